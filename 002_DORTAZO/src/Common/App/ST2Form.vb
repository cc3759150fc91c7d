' Base window that fixes a form type ID and instance info at construction and sets KeyPreview so
' that the form's KeyDown sees keys before its controls do. On Load it first sets captions from an
' XML file named after the type ID, then turns off TabStop on top-level buttons. Enter moves focus
' through the tab order, which now skips those buttons, and selects the whole text of a plain or
' ST2 text box it lands on. Closing or disposing reports the form to the shared form manager from
' ST2App.
Option Strict On
Option Explicit On

Imports System.Windows.Forms
Imports System.Xml
Imports DORTAZO.Common.Controls

Namespace Common.App

    ''' <summary>
    ''' ST2ウィンドウ基本クラス
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Class ST2Form

        Public NewState As Short
        Public Rc As Short

#Region "フォームタイプID・インスタンス情報"
        ''' <summary>
        ''' フォームタイプID
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Private m_strFormTypeID As String
        ''' <summary>
        ''' フォームタイプIDの設定
        ''' </summary>
        ''' <param name="strFormTypeID">[in]フォームタイプID</param>
        ''' <remarks>
        ''' </remarks>
        Private Sub SetFormTypeID(ByVal strFormTypeID As String)
            ' Private and called only from the two-argument constructor, so the type ID cannot
            ' change after construction.
            m_strFormTypeID = strFormTypeID
        End Sub


        ''' <summary>
        ''' フォームインスタンス情報
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Private m_strFormInstanceInfo As String
        ''' <summary>
        ''' フォームインスタンス情報の設定
        ''' </summary>
        ''' <param name="strFormInstanceInfo">[in]フォームインスタンス情報</param>
        ''' <remarks>
        ''' </remarks>
        Public Sub SetFormInstanceInfo(ByVal strFormInstanceInfo As String)
            ' Public, unlike the type ID setter, so callers can replace the instance info after
            ' construction.
            m_strFormInstanceInfo = strFormInstanceInfo
        End Sub

        ''' <summary>
        ''' フォームタイプIDの取得
        ''' </summary>
        ''' <returns>フォームタイプID</returns>
        ''' <remarks>
        ''' </remarks>
        Public Function GetFormTypeID() As String
            Return m_strFormTypeID
        End Function


        ''' <summary>
        ''' フォームインスタンス情報の取得
        ''' </summary>
        ''' <returns>フォームインスタンス情報</returns>
        ''' <remarks>
        ''' </remarks>
        Public Function getFormInstanceInfo() As String
            Return m_strFormInstanceInfo
        End Function
#End Region

        ''' <summary>
        ''' フォーカス設定
        ''' </summary>
        ''' <param name="myForm">フォームのインスタンス</param>
        ''' <param name="inActiveCtl">アクティブコントロール</param>
        ''' <remarks></remarks>
        Public Sub SetFocus(ByVal myForm As Form, ByVal inActiveCtl As Control, ByVal inKeyValue As Integer)

            ' Types whose namespace is C1.Win.C1TrueDBGrid get no Enter handling here, so the grid
            ' keeps the key. With no active control (the form itself has focus) nothing is done.
            If inActiveCtl Is Nothing Then Exit Sub
            Select Case inActiveCtl.GetType().Namespace
                Case "C1.Win.C1TrueDBGrid"
                Case Else
                    'Enterキーでフォーカスの移動処理
                    Try
                        ' Only Enter goes on to move focus; any other key leaves before any
                        ' selection is made.
                        Select Case inKeyValue
                            Case Keys.Enter
                                ' The arguments mean forward, TabStop controls only, nested
                                ' controls included, and no wrap, so Enter on the last control
                                ' leaves focus where it is.
                                myForm.SelectNextControl(inActiveCtl, True, True, True, False)
                            Case Else
                                Exit Sub
                        End Select
                        ' GetType Is compares exact runtime types, so a class derived from one of
                        ' these four gets no text selection. Select(0, Length) highlights all of
                        ' the text so that typing replaces it.
                        If myForm.ActiveControl.GetType Is GetType(System.Windows.Forms.TextBox) Or _
                        myForm.ActiveControl.GetType Is GetType(ST2TextBoxDate) Or _
                        myForm.ActiveControl.GetType Is GetType(ST2TextBoxNum) Or _
                        myForm.ActiveControl.GetType Is GetType(ST2TextBoxStr) Then
                            Dim txt As TextBox = CType(myForm.ActiveControl, TextBox)
                            txt.Select(0, txt.Text.Length)
                        End If
                    Catch exp As System.Exception
                        'ログ書き込み
                        ST2ErrorManager.WriteLog(exp)

                        ' The error is logged and shown but not rethrown, so one failed Enter does
                        ' not break later key handling.
                        Call ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(exp))
                    End Try


            End Select

        End Sub

        ''' <summary>
        ''' ラベル設定
        ''' </summary>
        ''' <param name="frmForm">ST2フォーム</param>
        ''' <remarks></remarks>
        Public Shared Sub SetLabel(ByVal frmForm As ST2Form)
            Dim labelText As String
            Dim name As String
            Dim strFileName As String
            Dim xmlDocument As XmlDocument

            xmlDocument = New XmlDocument()
            Try
                '外部リソースファイル読込
                strFileName = ST2App.GetSystemInfo.GetEnvironmentFilePath + "\FormsXml" + "\" + frmForm.GetFormTypeID() + ".xml"
                ' A missing file is not an error: the form keeps its designer captions and only a
                ' debug line is written.
                If Not System.IO.File.Exists(strFileName) Then
                    System.Diagnostics.Debug.WriteLine(frmForm.GetFormTypeID + "フォームの画面項目設定XMLは存在しません:[" & strFileName & "]")
                    Exit Sub
                End If
                xmlDocument.Load(strFileName)

                '定義文解析
                For Each node As XmlNode In xmlDocument.Item("DefFormItems")
                    Select Case node.Name

                        '格納してあるXMLのフォームにタイトルを表示する設定
                        Case "FormTitle"
                            ' Each node has its own Try, so one bad entry does not stop the ones
                            ' after it.
                            Try
                                '値読替
                                labelText = node.Attributes.GetNamedItem("Text").Value

                                'ウィンドウに適用
                                frmForm.Text = labelText
                            Catch ex As System.Exception
                                System.Diagnostics.Debug.WriteLine("フォームタイトルの指定が不正:name[" & name & "]")
                            End Try

                        '格納してあるXMLのフォーム内にラベルを表示する設定
                        Case "FormItem"
                            Try
                                '項目指定部取得
                                name = node.Attributes.GetNamedItem("Name").Value
                                '値読替
                                labelText = node.Attributes.GetNamedItem("Text").Value

                                Dim ctl As Control
                                'ウィンドウ内のコントロールに適用
                                ctl = CType(CallByName(frmForm, name, CallType.Get), Control)
                                ctl.Text = labelText
                            Catch ex As System.Exception
                                System.Diagnostics.Debug.WriteLine("Xmlの指定が不正orフォームにコントロールがないorコントロールのModifiersがPublicでない:name[" & name & "]")
                            End Try

                        ' Other element names, along with XML comment nodes (named #comment), are
                        ' skipped.
                        Case Else
                            ' 何もしない

                    End Select
                Next
            Catch ex As System.Exception
                System.Diagnostics.Debug.WriteLine("画面項目名指定のXMLファイルが不正:[" & strFileName & "]")

            Finally
                xmlDocument = Nothing

            End Try
        End Sub

        ''フォームのプロパティを設定する
        Public Sub SetFormPropertys(ByVal frmForm As ST2Form)

            '初期化
            If m_strFormTypeID = "LOGIN" Then

            Else
                'フォームに配置されているコントロールのTabStop設定
                For Each ctl As Control In frmForm.Controls
                    ' Only the form's direct Controls are checked, and only with exact types, so
                    ' buttons inside panels and subclasses of Button or ST2Button keep their
                    ' TabStop. The LOGIN form skips this step entirely.
                    If ctl.GetType Is GetType(Button) Or _
                    ctl.GetType Is GetType(DORTAZO.Common.Controls.Base.ST2Button) Then
                        ctl.TabStop = False
                    End If
                Next
            End If

        End Sub

#Region " コンストラクタ "
        Public Sub New(ByVal strFormTypeID As String, ByVal strFormInstanceInfo As String)
            '自動生成するコードにより必要
            InitializeComponent()
            ' フォームタイプIDを設定
            SetFormTypeID(strFormTypeID)
            ' フォームインスタンス情報を設定
            SetFormInstanceInfo(strFormInstanceInfo)

            ' Without this, the form-level KeyDown below would not get Enter while a child control
            ' has focus.
            Me.KeyPreview = True

        End Sub

        ''' <summary>
        ''' Leaves the type ID and instance info as Nothing and KeyPreview at its designer value.
        ''' </summary>
        Public Sub New()
            '自動生成するコードにより必要
            InitializeComponent()
        End Sub
#End Region

        ''' <summary>
        ''' SetLabel handles its own errors, so this catch mainly covers SetFormPropertys; the form
        ''' still opens after either one fails.
        ''' </summary>
        Private Sub ST2BaseForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
            Try

                'ラベル設定
                SetLabel(Me)

                'TabStop対応
                SetFormPropertys(Me)


            Catch exp As System.Exception
                'ログ書き込み
                ST2ErrorManager.WriteLog(exp)

                Call ST2Message2.Show("SYS012", "", ST2ErrorManager.GetErrorInfo(exp))
            End Try
        End Sub

        '閉じるボタン押下時(Closingイベント内Returnの後)、リスト操作(SetBindingContext)後に発生
        Private Sub ST2BaseForm_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
            ' Both this handler and OnClosed call CloseForm, so it can be reached twice for the
            ' same form.
            ST2App.GetBaseFrmMgr.CloseForm(Me)
        End Sub

        Protected Overrides Sub OnClosed(ByVal e As System.EventArgs)
            ' Runs before MyBase.OnClosed, so the manager is told before any Closed event handlers
            ' run.
            ST2App.GetBaseFrmMgr.CloseForm(Me)
            MyBase.OnClosed(e)
        End Sub

        'フォームでのKeyDownイベント（Enterキー押下でのフォーカス移動）
        ''' <summary>
        ''' キーダウン処理
        ''' </summary>
        ''' <param name="sender">処理呼出もと</param>
        ''' <param name="e">イベントソース</param>
        ''' <remarks></remarks>
        Private Sub ST2Form_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
            ' ActiveControl is Nothing when the form itself has focus, and SetFocus returns at
            ' once in that case.
            Call SetFocus(Me, Me.ActiveControl, e.KeyValue)
        End Sub

    End Class

End Namespace
