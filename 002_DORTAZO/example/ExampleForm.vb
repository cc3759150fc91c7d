Imports DORTAZO.Frame.Forms

''' <summary>
''' The example's main screen: a MAINForm with its logic and toolbar modes.
''' </summary>
Public Class ExampleForm
    Inherits MAINForm

    Public Const FormTypeID As String = "EXAMPLE"

    Public Sub New()
        MyBase.New(FormTypeID, "")
        FrmLg = New DORTAZO.Frame.Logics.MAINLogic
        SetToolBarInfo(New ST2ToolBarGroupType() {ST2ToolBarGroupType.EntryNormalWithPrint, _
            ST2ToolBarGroupType.UpdateOnlyWithPrint, ST2ToolBarGroupType.InquiryOnlyWithPrint})
        Me.Text = ST2App.GetSystemInfo().GetApplicationTitle()
        Me.LA_TITLE.Text = "サンプル画面"
    End Sub

End Class
