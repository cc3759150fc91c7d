Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Text
Imports System.Windows.Forms
Imports DORTAZO.Common
Imports DORTAZO.Common.App

Namespace Common
    ''' -----------------------------------------------------------------------
    ''' ErrorManagerクラス
    ''' 	[Name]	ST2ErrorManager
    ''' 	[Detail]	エラーログ操作クラス
    ''' -----------------------------------------------------------------------
    ''' 	[Notes]	特になし
    ''' -----------------------------------------------------------------------
    ''' 	[History]
    ''' 		[CoverStory]	2005/06/15(Thu)
    ''' -----------------------------------------------------------------------
    Public Class ST2ErrorManager

#Region "メンバー定数定義"
        ''' <summary>
        ''' Starts with a backslash because it is appended directly to the configured folder path.
        ''' </summary>
        Private Const ErrLogFileName As String = "\ST2ErrLog.txt"
#End Region

#Region "静的メソッド"

        ''' -----------------------------------------------------------------------
        ''' WriteLogメソッド
        ''' 	[Name]	WriteLog
        ''' 	[Detail]	エラーログ書き込み処理
        ''' -----------------------------------------------------------------------
        ''' 	[In]	System.Exception
        ''' 	[Out]	なし
        ''' 	[Notes]	特になし
        ''' -----------------------------------------------------------------------
        ''' 	[History]
        ''' 		[CoverStory]		2005/06/15(Thu)
        ''' -----------------------------------------------------------------------
        Public Shared Sub WriteLog(ByVal e As System.Exception)

            Dim log As StreamWriter
            ' The file is opened in append mode with Shift_JIS encoding, so entries accumulate
            ' across runs.
            Try

                'ログ書き込み
                log = New StreamWriter(ST2App.GetSystemInfo().GetErrLogFilePath() + ST2ErrorManager.ErrLogFileName, True, System.Text.Encoding.GetEncoding("Shift_JIS"))
                ' Each entry consists of a row of asterisks, the time and message, the exception
                ' type, the stack trace and a blank line.
                log.WriteLine("******************************************************************************")
                log.WriteLine(Now & " " & e.Message)
                log.WriteLine(e.GetType.ToString)
                log.WriteLine(e.StackTrace)
                log.WriteLine()
                log.Close()

            Catch ex As System.Exception
                'ログが出力できません
                MessageBox.Show("アプリケーションエラーが発生しましたが、システム情報に不備があるため" & ControlChars.NewLine & _
                               "エラーログを出力できません。システム管理者へお問い合わせください")
                ' A failure to write is reported once in a plain message box and is not rethrown,
                ' so the caller continues; the Finally block still runs.
                Return
            Finally
                ' Closes the writer when the failure happened after it was opened.
                If Not log Is Nothing Then log.Close()
                log = Nothing
            End Try

        End Sub

        ''' -----------------------------------------------------------------------
        ''' GetErrorInfoメソッド
        ''' 	[Name]	GetErrorInfo
        ''' 	[Meaning]	エラー情報取得処理 
        ''' 	[Detail]	エラー内容を文字列で返す
        ''' -----------------------------------------------------------------------
        ''' 	[In]	System.Exception
        ''' 	[Out]	エラー情報（String)
        ''' 	[Notes]	特になし
        ''' -----------------------------------------------------------------------
        ''' 	[History]
        ''' 		[CoverStory]		2005/07/26(Tue)
        ''' -----------------------------------------------------------------------
        Public Shared Function GetErrorInfo(ByVal e As System.Exception) As String

            Dim ErrInfo As New StringBuilder

            Try
                'エラー内容をBuffに設定
                ErrInfo.Append(e.GetType.ToString & ControlChars.NewLine)
                ' Example: an InvalidOperationException with message "x" yields
                ' "System.InvalidOperationException", a line break, then "x".
                ErrInfo.Append(e.Message)

                Return ErrInfo.ToString

            Catch ex As System.Exception

                ' Any failure here, such as being passed Nothing, yields an empty string instead
                ' of throwing.
                Return ""
            End Try

        End Function

#End Region

    End Class

End Namespace
