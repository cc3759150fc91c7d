' Builds user-facing error messages and appends exception details to a text log file, keeping the
' title and message in shared fields between steps. Both GetErrMessage overloads pick the message
' title from the first two characters of the error code in the same way. They differ only in the
' second line: one adds a fixed instruction to contact the system administrator, the other adds
' the caller's text.
Option Strict Off
Option Explicit On 

Imports DORTAZO.Common
Imports DORTAZO.Common.CharConst
Imports System.Windows.Forms
Imports DORTAZO.Common.App
Imports System.IO
Namespace Common
    Public Class WriteExceptionLog
        Private Const ErrLogFileName As String = "\ST2ErrLog.txt"
        Private Shared ErrButtons = MessageBoxButtons.OK
        Private Shared ErrIcon = MessageBoxIcon.Exclamation
        Private Shared ErrTitle As String
        Private Shared ErrMessage As String
        Private Shared OutMode As Short
        Private Shared LogWriter As StreamWriter

        Public Shared Function GetErrMessage(ByVal ErrCd As String) As String
            Dim ErrKd As String
            ' A code shorter than two characters makes Substring throw. The title is held in a
            ' shared field, so a prefix other than AP, DB or SY reuses whatever title an earlier
            ' call set.
            ErrKd = ErrCd.Substring(0, 2)
            If ErrKd = "AP" Then
                ErrTitle = "アプリケーションエラー"
            ElseIf ErrKd = "DB" Then
                ErrTitle = "データベースエラー"
            ElseIf ErrKd = "SY" Then
                ErrTitle = "システムエラー"
            End If
            ErrMessage = ErrTitle & "が発生しました。" & vbCrLf & "システム管理者に問い合わせてください。"
            Return ErrMessage
        End Function

        Public Shared Sub WriteLog(ByVal e As System.Exception, ByVal Mode As Short)

            OutMode = Mode
            ' The constant begins with a backslash, so it is appended straight onto the directory
            ' path returned here. The True argument opens the file for appending, so each call
            ' adds an entry after the earlier ones.
            LogWriter = New StreamWriter(App.ST2App.GetSystemInfo.GetErrLogFilePath() + ErrLogFileName, True)
            LogWriter.WriteLine(vbCrLf & "******************************************************************************")
            LogWriter.WriteLine(Now & " " & e.Message & e.GetType.ToString & vbCrLf & e.StackTrace)
            LogWriter.Close()
            LogWriter = Nothing
        End Sub

        Public Shared Function GetErrMessage(ByVal ErrCd As String, ByVal ErrMsg As String) As String
            Dim ErrKd As String
            ErrKd = ErrCd.Substring(0, 2)
            If ErrKd = "AP" Then
                ErrTitle = "アプリケーションエラー"
            ElseIf ErrKd = "DB" Then
                ErrTitle = "データベースエラー"
            ElseIf ErrKd = "SY" Then
                ErrTitle = "システムエラー"
            End If
            ErrMessage = ErrTitle & "が発生しました。" & vbCrLf & ErrMsg
            Return ErrMessage
        End Function
    End Class

End Namespace
