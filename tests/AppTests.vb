Imports System.IO
Imports DORTAZO
Imports DORTAZO.Common
Imports DORTAZO.Common.App
Imports DORTAZO.Database

' D1 start of an application, D2 messages and error log, D7 a screen's authority
Public Class AppTests

    Public Sub New()
        ' xUnit builds a new AppTests for each test, so TestEnv.Init runs before every test
        ' method.
        TestEnv.Init()
    End Sub

    <Fact>
    Public Sub D1_SettingsFileGivesTheSystemInformationAndTitles()
        Dim info As ST2SystemInfo = ST2App.GetSystemInfo()
        Assert.Equal(DBType.ODBC, info.GetConnectDBType())
        Assert.Equal("DSN=ST2;UID=st2;PWD=st2", info.GetConnectString())
        Assert.Equal("EXAMPLE", info.GetLoginId())
        Assert.True(Directory.Exists(info.GetErrLogFilePath()))
        Assert.Equal("DORTAZO サンプル", info.GetApplicationTitle())
        Assert.Equal("DORTAZO", info.GetMessageBoxTitle())
        ' A type left unset keeps the OLE DB form.
        Assert.StartsWith("Provider=MSDAORA;Data Source=", New ST2SystemInfo().GetConnectString())
    End Sub

    <Fact>
    Public Sub D1_FormManagerNumbersInstancesAndLimitsTheWindows()
        Dim mgr As New ST2FormManager
        Dim forms As New List(Of ST2Form)
        Try
            For i As Integer = 1 To 4
                forms.Add(New ST2Form("F1", ""))
                Assert.True(mgr.Display(forms.Last()))
            Next
            ' Four F1 windows opened with a blank instance are numbered 1 to 4 in order, so the
            ' second, forms(1), is expected to carry "2".
            Assert.Equal("2", forms(1).getFormInstanceInfo())
            ' The same instance twice is refused; a closed number is given again.
            Assert.False(mgr.Display(New ST2Form("F1", "3")))
            Assert.True(mgr.CloseForm(forms(2)))
            Assert.True(mgr.ActivateDisplay("F1", "1"))
            Assert.False(mgr.ActivateDisplay("NONE"))
            ' Of the four instances, the one at forms(2) was closed, which leaves three.
            Assert.Equal(3, mgr.GetInstanceFormCount("F1"))
        Finally
            For Each f As ST2Form In forms
                f.Dispose()
            Next
        End Try
    End Sub

    <Fact>
    Public Sub D1_TheSixthWindowIsRefusedWithAMessage()
        Dim mgr As New ST2FormManager
        Dim forms As New List(Of ST2Form)
        For i As Integer = 1 To 5
            forms.Add(New ST2Form("F1", ""))
            mgr.Display(forms.Last())
        Next
        Using answer As New TestEnv.ModalAnswer(DialogResult.OK)
            ' Five windows are already shown, so this one is refused whatever its form name;
            ' Single also fails the test if no message, or more than one, was shown.
            Dim shown As Boolean = mgr.Display(New ST2Form("F2", ""))
            Assert.False(shown)
            Assert.Contains("5画面までしか開けません", answer.Texts.Single())
        End Using
        forms.ForEach(Sub(f) f.Dispose())
    End Sub

    <Fact>
    Public Sub D2_MessageTextComesFromTheFileWithItsParameters()
        Using answer As New TestEnv.ModalAnswer(DialogResult.Cancel)
            ' Show returns the result the ModalAnswer gives, Cancel here, and the three shown
            ' texts are read back in the order of the calls.
            Assert.Equal(DialogResult.Cancel, ST2Message2.Show("SYS001"))
            ST2Message2.Show("APP001", "U1")
            ST2Message2.Show("NOSUCH")
            Assert.Equal("画面を閉じます。よろしいですか？", answer.Texts(0))
            Assert.Equal("ユーザー[U1]にはこの画面の権限がありません。", answer.Texts(1))
            Assert.Equal("メッセージIDに合致する情報が見つかりません。", answer.Texts(2))
        End Using
        ' A message file that cannot be read gives its error and no message.
        Dim info As ST2SystemInfo = ST2App.GetSystemInfo()
        ' The private field holds the folder the message file is read from; pointing it at a
        ' folder whose MsgFile.xml is cut off in mid-tag makes the read fail.
        Dim envPath As Reflection.FieldInfo = GetType(ST2SystemInfo).GetField("strEnvironmentFilePath", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Dim saved As Object = envPath.GetValue(info)
        Dim badDir As String = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "st2badmsg")).FullName
        File.WriteAllText(Path.Combine(badDir, "MsgFile.xml"), "<DefMessageList><Message ID=")
        envPath.SetValue(info, badDir)
        Try
            Using answer As New TestEnv.ModalAnswer(DialogResult.OK)
                ' The failed read shows exactly one box, the read error, and Show returns
                ' DialogResult.None instead of an answer.
                Assert.Equal(DialogResult.None, ST2Message2.Show("SYS001"))
                Assert.Single(answer.Texts)
            End Using
        Finally
            ' Restored in Finally because the later tests use this same system information object
            ' and would otherwise read the broken file.
            envPath.SetValue(info, saved)
        End Try
    End Sub

    <Fact>
    Public Sub D2_ErrorsAreAppendedToTheLog()
        Dim logFile As String = ST2App.GetSystemInfo().GetErrLogFilePath() & "\ST2ErrLog.txt"
        ' Deleting the log first means the text read back holds only the two entries written
        ' below, one through ST2ErrorManager and one through WriteExceptionLog, both in the same
        ' file.
        File.Delete(logFile)
        ST2ErrorManager.WriteLog(New System.Exception("first"))
        WriteExceptionLog.WriteLog(New DORTAZO.Exception.AppException("APP-1", "second"), 0)
        ' The log is read as Shift_JIS, the encoding it is expected to be written in.
        Dim text As String = File.ReadAllText(logFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Assert.True(text.IndexOf("first") < text.IndexOf("second"))
        Assert.Contains("アプリケーションエラー", WriteExceptionLog.GetErrMessage("AP-1"))
    End Sub

    <Fact>
    Public Sub D7_RightsDecideTheInitialModeAndTheModeButtons()
        ' Keeps only role R1's menu row for program EXAMPLE, adds user T7REF with role T7R, which
        ' may refer (REF_CTL_FLG 1) but not update (UPD_CTL_FLG 0), and adds user T7NONE with role
        ' T7N, which has no menu row at all.
        TestEnv.Sql("DELETE FROM SMNU WHERE PRG_ID_CD = 'EXAMPLE' AND ROL_ID_KBN <> 'R1'", "DELETE FROM MUSR WHERE USR_ID_CD LIKE 'T7%'",
                    "INSERT INTO MUSR (USR_ID_CD, ROL_ID_KBN) VALUES ('T7REF', 'T7R')",
                    "INSERT INTO SMNU (ROL_ID_KBN, PRG_ID_CD, UPD_CTL_FLG, REF_CTL_FLG) VALUES ('T7R', 'EXAMPLE', '0', '1')",
                    "INSERT INTO MUSR (USR_ID_CD, ROL_ID_KBN) VALUES ('T7NONE', 'T7N')")
        Try
            ' Still logged in as EXAMPLE, the form is expected to start in new mode.
            Using frm As New Example.ExampleForm
                Assert.True(frm.CheckAuthority())
                frm.Show()
                Assert.True(ModeButton(frm, "RB_NewMode").Checked)
            End Using
            ' Changing the login id on the shared system information makes the next form check
            ' T7REF's rights.
            ST2App.GetSystemInfo().SetLoginId("T7REF")
            Using frm As New Example.ExampleForm
                Assert.True(frm.CheckAuthority())
                frm.Show()
                Assert.True(ModeButton(frm, "RB_RefMode").Checked)
                ' With reference rights only, the new and modification buttons are disabled and
                ' the form starts in reference mode.
                Assert.False(ModeButton(frm, "RB_NewMode").Enabled)
                Assert.False(ModeButton(frm, "RB_ModMode").Enabled)
                Assert.True(ModeButton(frm, "RB_RefMode").Enabled)
            End Using
            ST2App.GetSystemInfo().SetLoginId("T7NONE")
            Using frm As New Example.ExampleForm
                ' T7N has no menu row for EXAMPLE, so the authority check fails.
                Assert.False(frm.CheckAuthority())
            End Using
        Finally
            ST2App.GetSystemInfo().SetLoginId("EXAMPLE")
        End Try
    End Sub

    Friend Shared Function ModeButton(ByVal frm As Form, ByVal name As String) As RadioButton
        ' Find searches nested containers too; an unknown name gives an empty array, and the (0)
        ' index then throws.
        Return frm.Controls.Find(name, True)(0)
    End Function

End Class
