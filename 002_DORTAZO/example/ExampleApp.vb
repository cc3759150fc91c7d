''' <summary>
''' The example application: reads its settings through -I, opens one main screen and runs
''' until it closes.
''' </summary>
Public Class ExampleApp
    Inherits ST2App

    <STAThread()> Public Shared Sub Main()
        Try
            Start(New ST2CommandLineManager().GetIniXmlFilePath())
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "Example", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub
        End Try
        Dim frm As New ExampleForm
        If Not frm.CheckAuthority() Then
            ST2Message2.Show("APP001", GetSystemInfo().GetLoginId())
            Exit Sub
        End If
        m_frmManager.SetMainForm(frm, True)
        AddHandler frm.FormClosed, Sub() ST2App.Quit()
        Application.Run()
    End Sub

    ''' <summary>Sets up the system information and the form manager from a settings file.</summary>
    Public Shared Sub Start(ByVal strSettingsPath As String)
        m_siSystemInfo = New ExampleSystemInfo(strSettingsPath)
        m_siSystemInfo.SetSystemInfo()
        m_siSystemInfo.SetApplicationInfo()
        m_frmManager = New ST2FormManager
    End Sub

End Class
