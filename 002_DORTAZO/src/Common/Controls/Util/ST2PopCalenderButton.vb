' Shows a small fixed-size button that opens a calendar popup and passes the chosen date to its
' owner through OnSelectedDate. InitDate sets the date the calendar opens on. Each click builds a
' new ST2CalenderForm tied to the owning form and this button, and that form's OnSelectedDate is
' forwarded with this button as sender. WithSlashDate is handed to each new form as its WithSlash
' setting.
Imports System.ComponentModel

Imports DORTAZO.Common.Controls.Base

Namespace Common.Controls.Util

    ''' <summary>
    ''' ST2PopCalenderButton の概要の説明です。
    ''' </summary>
    <DefaultEvent("OnSelectedDate"), _
     DefaultProperty("WithSlashDate"), _
     ToolboxBitmap(GetType(System.Windows.Forms.Button))> _
    Public Class ST2PopCalenderButton
        Inherits ST2Ten3SPButton

        ''' <summary>
        ''' Because the field is declared WithEvents, each click's new form replaces the old one and
        ''' the handler below follows the newest form.
        ''' </summary>
        Private WithEvents CalenderFrm As ST2CalenderForm

        Public Event OnSelectedDate(ByVal sender As Object, ByVal SelectedDate As String)

        Private OwnerFrm As System.Windows.Forms.Form
        Private mStartDate As String
        Private mResultDate As String
        Private mWithSlashDate As Boolean

        Public Sub New()
            Me.CreateControl()

            ' The size is fixed at 21 by 21, and the Resize handler restores it whenever anything
            ' changes it.
            Me.Width = 21
            Me.Height = 21
        End Sub

#Region "Public Function"
        ''' <summary>
        ''' The date is kept as "yyyy/MM/dd", with slashes, whether it is given with them or as
        ''' "yyyyMMdd"; it passes the 8-character check on click.
        ''' </summary>
        Public Sub InitDate(ByVal StartDate As String)
            mStartDate = StartDate
            ' The calendar reads the date with slashes, so "20240510" and "2024/05/10" both open
            ' on that day.
            mStartDate = DORTAZO.Common.Util.ST2DateUtil.ConvDateStringToWithSlash(mStartDate.Replace("/", ""))
        End Sub
#End Region

#Region "Public Property"
        <Category("ST2PopCalenderButton"), _
         Description("戻り値にｽﾗｯｼｭが必要な場合はTRUEを設定してください。戻り値を返却するｲﾍﾞﾝﾄ[OnSelectedDate]で必要です。")> _
        Public Property WithSlashDate() As Boolean
            Get
                Return mWithSlashDate
            End Get
            Set(ByVal value As Boolean)
                mWithSlashDate = value
            End Set
        End Property
#End Region

#Region "Private Function"
        Private Sub ST2PopCalenderButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Click
            ' If InitDate was never called the start date is Nothing, so it becomes empty here and
            ' then falls back to today below.
            If mStartDate Is Nothing Then
                mStartDate = ""
            End If
            OwnerFrm = Me.FindForm()
            Me.Parent = Me.Parent

            CalenderFrm = New ST2CalenderForm(OwnerFrm, Me)

            CalenderFrm.WithSlash = mWithSlashDate
            ' A start date that is blank or shorter than 8 characters is replaced with today's
            ' date as Today.ToString formats it, which follows the current culture.
            If mStartDate.Trim() = "" Then
                mStartDate = Today.ToString()
            End If

            If mStartDate.Length < 8 Then
                mStartDate = Today.ToString()
            End If

            CalenderFrm.ShowCalender(mStartDate)
        End Sub

        Private Sub ST2PopCalenderButton_Resize(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Resize
            Me.Width = 21
            Me.Height = 21
        End Sub
#End Region

        Private Sub CalenderFrm_OnSelectedDate(ByVal sender As Object, ByVal SelectedDate As String) Handles CalenderFrm.OnSelectedDate
            ' The event is re-raised with this button as sender, so listeners never deal with the
            ' popup form.
            RaiseEvent OnSelectedDate(Me, SelectedDate)
        End Sub

    End Class

End Namespace
