' Shows message boxes whose text, icon, buttons and default button come from MsgFile.xml in the
' environment folder named by the system settings. Show loads the file on every call and finds the
' first Message element under DefMessageList whose ID attribute equals the requested ID. It builds
' the text from that element's MSG1 to MSG4 attributes around the two caller strings, and maps the
' one-letter ICON, BUTTON and FOCUS codes through GetIcon, GetButton and GetDefButton. It returns
' the button the user pressed, or DialogResult.None when the file is missing or unreadable, the ID
' is not found, or building the box fails.
Imports System.IO
Imports System.Xml
Imports System.Windows.Forms
Imports DORTAZO.Common.App

Namespace Common
    ''' -----------------------------------------------------------------------
    ''' Message2クラス
    ''' 	[Name]	ST2Message2
    ''' 	[Detail]	メッセージファイルに定義されたメッセージの表示クラス
    ''' -----------------------------------------------------------------------
    ''' 	[Notes]	特になし
    ''' -----------------------------------------------------------------------
    Public Class ST2Message2

#Region "静的メソッド"

        ''' -----------------------------------------------------------------------
        ''' Showメソッド
        ''' 	[Name]	Show
        ''' 	[Detail]	メッセージIDに合致するメッセージを表示する
        ''' -----------------------------------------------------------------------
        ''' 	[In]	MsgId		: メッセージID
        ''' 			PrmString1	: MSG1とMSG2の間に挿入する文字列
        ''' 			PrmString2	: MSG3とMSG4の間に挿入する文字列
        ''' 	[Out]	Function	: DialogResult
        ''' 	[Notes]	特になし
        ''' -----------------------------------------------------------------------
        Public Shared Function Show(ByVal MsgId As String, _
                                    Optional ByVal PrmString1 As String = "", _
                                    Optional ByVal PrmString2 As String = "") As DialogResult

            ' Left at its default, DialogResult.None, on every path that does not reach the
            ' MessageBox call.
            Dim ret As DialogResult
            Dim msgDoc As XmlDocument
            Dim isFound As Boolean
            Dim buttonKbn As String
            Dim defButtonKbn As String
            Dim iconKbn As String
            Dim msgText1 As String
            Dim msgText2 As String
            ' The caption is read before the file is loaded, so the error boxes below use it too.
            Dim title As String = ST2App.GetSystemInfo().GetMessageBoxTitle()

            msgDoc = New XmlDocument
            ' With no resolver, external references in the message file are not fetched.
            msgDoc.XmlResolver = Nothing
            Try
                'メッセージファイルの読み込み
                Dim msgFilePath As String = ST2App.GetSystemInfo().GetEnvironmentFilePath() + "\MsgFile.xml"
                If Not File.Exists(msgFilePath) Then
                    MessageBox.Show("メッセージファイルが見つかりません。:[MsgFile.xml]", title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                    Return ret
                End If
                ' The file is reloaded on every call, so edits to it take effect without a
                ' restart.
                msgDoc.Load(msgFilePath)

            Catch ex As System.Exception
                ' The message file itself cannot be read, so the error is shown without it.
                ST2ErrorManager.WriteLog(ex)
                ' Both WriteLog and GetErrorInfo report problems with their own plain message box
                ' rather than through Show, so this error path cannot call back into Show.
                MessageBox.Show(ST2ErrorManager.GetErrorInfo(ex), title, MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return ret
            End Try

            isFound = False
            ' Walks the children of the DefMessageList element; nodes that are not named Message
            ' are skipped by the name check.
            For Each node As XmlNode In msgDoc("DefMessageList")
                ' The first matching element wins, and later elements with the same ID are never
                ' read.
                If node.Name = "Message" AndAlso node.Attributes.GetNamedItem("ID").Value = MsgId Then
                    isFound = True
                    Try
                        iconKbn = CnvNXmlAtteToZStr(CType(node.Attributes.GetNamedItem("ICON"), XmlAttribute))
                        buttonKbn = CnvNXmlAtteToZStr(CType(node.Attributes.GetNamedItem("BUTTON"), XmlAttribute))
                        defButtonKbn = CnvNXmlAtteToZStr(CType(node.Attributes.GetNamedItem("FOCUS"), XmlAttribute))
                        msgText1 = CnvNXmlAtteToZStr(CType(node.Attributes.GetNamedItem("MSG1"), XmlAttribute))
                        ' Example: MSG1 "Save ", PrmString1 "order" and MSG2 " failed" give "Save
                        ' order failed".
                        msgText1 &= PrmString1
                        msgText1 &= CnvNXmlAtteToZStr(CType(node.Attributes.GetNamedItem("MSG2"), XmlAttribute))
                        msgText2 = CnvNXmlAtteToZStr(CType(node.Attributes.GetNamedItem("MSG3"), XmlAttribute))
                        msgText2 &= PrmString2
                        msgText2 &= CnvNXmlAtteToZStr(CType(node.Attributes.GetNamedItem("MSG4"), XmlAttribute))
                        ' The line break between the two halves is added only when the second half
                        ' has text, so a one-part message has no trailing newline.
                        If msgText2.Length > 0 Then msgText1 &= ControlChars.NewLine

                        ' Missing ICON, BUTTON or FOCUS attributes become empty strings and fall
                        ' back to the defaults: no icon, OK only, first button focused.
                        ret = MessageBox.Show(msgText1 & msgText2, title, GetButton(buttonKbn), GetIcon(iconKbn), GetDefButton(defButtonKbn))
                        Return ret

                    Catch ex As System.Exception
                    End Try
                    ' Reached only if building or showing the box threw; the error is dropped, and
                    ' since isFound is already True no not-found box follows, so None is returned.
                    Exit For
                End If
            Next

            ' Shown only when no Message element carries the requested ID.
            If Not isFound Then
                MessageBox.Show("メッセージIDに合致する情報が見つかりません。", title, MessageBoxButtons.OK, MessageBoxIcon.Error)
            End If

            Return ret

        End Function

#End Region

#Region "変換処理"

        ''' -----------------------------------------------------------------------
        ''' GetIconメソッド
        ''' 	[Name]	GetIcon
        ''' 	[Detail]	アイコン区分からMessageBoxIconを取得する
        ''' -----------------------------------------------------------------------
        Private Shared Function GetIcon(ByVal IconKbn As String) As MessageBoxIcon
            ' E, I, Q and W map to error, information, question and warning; any other code,
            ' including an empty one, shows no icon.
            Select Case IconKbn
                Case "E"
                    Return MessageBoxIcon.Error
                Case "I"
                    Return MessageBoxIcon.Information
                Case "Q"
                    Return MessageBoxIcon.Question
                Case "W"
                    Return MessageBoxIcon.Warning
                Case Else
                    Return MessageBoxIcon.None
            End Select
        End Function

        ''' -----------------------------------------------------------------------
        ''' GetButtonメソッド
        ''' 	[Name]	GetButton
        ''' 	[Detail]	ボタン区分からMessageBoxButtonsを取得する
        ''' -----------------------------------------------------------------------
        Private Shared Function GetButton(ByVal ButtonKbn As String) As MessageBoxButtons
            ' O gives OK, C gives OK/Cancel and R gives Retry/Cancel; anything else falls back to
            ' OK.
            Select Case ButtonKbn
                Case "O"
                    Return MessageBoxButtons.OK
                Case "C"
                    Return MessageBoxButtons.OKCancel
                Case "R"
                    Return MessageBoxButtons.RetryCancel
                Case Else
                    Return MessageBoxButtons.OK
            End Select
        End Function

        ''' -----------------------------------------------------------------------
        ''' GetDefButtonメソッド
        ''' 	[Name]	GetDefButton
        ''' 	[Detail]	フォーカス区分からMessageBoxDefaultButtonを取得する
        ''' -----------------------------------------------------------------------
        Private Shared Function GetDefButton(ByVal DefButtonKbn As String) As MessageBoxDefaultButton
            ' Only "1", "2" or "3" are recognised; anything else focuses the first button.
            Select Case DefButtonKbn
                Case "1"
                    Return MessageBoxDefaultButton.Button1
                Case "2"
                    Return MessageBoxDefaultButton.Button2
                Case "3"
                    Return MessageBoxDefaultButton.Button3
                Case Else
                    Return MessageBoxDefaultButton.Button1
            End Select
        End Function

        ''' -----------------------------------------------------------------------
        ''' CnvNXmlAtteToZStrメソッド
        ''' 	[Name]	CnvNXmlAtteToZStr
        ''' 	[Detail]	XML属性値を文字列に変換する(属性なしは空文字)
        ''' -----------------------------------------------------------------------
        Private Shared Function CnvNXmlAtteToZStr(ByVal Indat As XmlAttribute) As String
            ' Lets an absent attribute read as an empty string instead of failing on Value.
            If Indat Is Nothing Then
                Return ""
            Else
                Return Indat.Value
            End If
        End Function

#End Region

    End Class

End Namespace
