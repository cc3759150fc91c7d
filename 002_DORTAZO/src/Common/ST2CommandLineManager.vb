' Parses the process command line once, when an instance is constructed, and keeps the value that
' follows the -I switch as the settings XML path. GetIniXmlFilePath returns that path afterwards.
' Every argument after the program path must be a two-character switch starting with a hyphen, and
' -I in either case must be followed by one more argument. Anything else makes construction fail
' with an exception. When -I is absent, the path stays an empty string.
Option Strict On
Option Explicit On

Imports DORTAZO.Common.App

Namespace Common

    ''' -----------------------------------------------------------------------
    ''' CommandLineManagerクラス
    ''' 	[Name]	ST2CommandLineManager
    ''' 	[Detail]	コマンドライン解析処理クラス
    ''' -----------------------------------------------------------------------
    ''' 	[Notes]	特になし
    ''' -----------------------------------------------------------------------
    ''' 	[History]
    ''' 		[CoverStory]		2005/07/02(Sat)
    ''' -----------------------------------------------------------------------
    Public Class ST2CommandLineManager

#Region "メンバー変数の定義"
        '----------------------------------------------------------------------
        'メンバー定数定義
        '----------------------------------------------------------------------
        '設定XMLファイル名称
        Private strIniXmlFilePath As String = ""


#End Region

#Region "コンストラクタ定義"
        '----------------------------------------------------------------------
        'コンストラクタ定義
        '----------------------------------------------------------------------
        Public Sub New()
            MyBase.New()
            ' Parsing happens here, so any command-line error surfaces as an exception from New.
            Initialize()
        End Sub

#End Region

#Region "初期処理"
        ''' -----------------------------------------------------------------------
        ''' Initializeメソッド
        ''' 	[Name]	Initialize
        ''' 	[Detail]	初期処理
        ''' -----------------------------------------------------------------------
        ''' 	[In]	なし
        ''' 	[Out]	なし
        ''' 	[Notes]	特になし
        ''' -----------------------------------------------------------------------
        ''' 	[History]
        ''' 		[CoverStory]	2005/07/02(Sat)
        ''' -----------------------------------------------------------------------
        Private Sub Initialize()
            Try
                'コマンドライン解析
                Dim CmdLine As String()
                ' Element 0 is the program itself, which is why the loop starts at 1.
                CmdLine = Environment.GetCommandLineArgs()

                'パラメータの数
                Dim ParamCount As Integer
                For ParamCount = 1 To CmdLine.Length - 1
                    'コマンドライン文字列の切り出し
                    Dim com As String = CmdLine(ParamCount)
                    com = com.Trim()
                    ' An argument that is empty after trimming has no first character, so
                    ' Substring throws here, and that error reaches the caller like the explicit
                    ' checks below.
                    Dim headChar As String = com.Substring(0, 1)

                    'コマンドライン・チェック
                    If Not headChar = "-" Or Not com.Length = 2 Then
                        'チェックエラー
                        Throw New System.Exception("コマンドの指定に誤りがあります : " & com)
                    Else
                        ' Upper-casing makes -i and -I equivalent.
                        com = com.ToUpper()
                        Dim cmdKey As String = com.Substring(1, 1)
                        Select Case cmdKey

                            'システム設定XMLパス
                            Case "I"
                                ' Advancing the loop counter consumes the value after -I so it is
                                ' not parsed as a switch; for "-i settings.xml", index 1 is the
                                ' switch, index 2 becomes the path, and the next pass starts at 3.
                                ParamCount = ParamCount + 1
                                ' A trailing -I with nothing after it is rejected.
                                If ParamCount > CmdLine.Length - 1 Then
                                    'コマンドエラー
                                    Throw New System.Exception("コマンドパラメータの指定に誤りがあります : " & com)
                                End If
                                'パラメーター
                                strIniXmlFilePath = CmdLine(ParamCount).Trim()
                            Case Else
                                'コマンドエラー
                                Throw New System.Exception("未サポートコマンドパラメータが指定されました : " & com)
                        End Select
                    End If
                Next ParamCount

            Catch exp As System.Exception
                ' Passes the error on to whoever called New; nothing is logged here.
                Throw exp
            End Try
        End Sub

#End Region

#Region "変数取得"
        ''' -----------------------------------------------------------------------
        ''' GetIniXmlFilePathメソッド
        ''' 	[Name]	GetIniXmlFilePath
        ''' 	[Detail]	システム設定XMLパス取得
        ''' -----------------------------------------------------------------------
        ''' 	[In]	void
        ''' 	[Out]	Function：String		：システム設定XMLフルパス
        ''' 	[Notes]	特になし
        ''' -----------------------------------------------------------------------
        ''' 	[History]
        ''' 		[CoverStory]		2005/07/02(Sat)
        ''' -----------------------------------------------------------------------
        Public Function GetIniXmlFilePath() As String
            ' Empty unless -I was given; when several -I switches appear, the last one wins.
            Return strIniXmlFilePath
        End Function

#End Region

    End Class

End Namespace
