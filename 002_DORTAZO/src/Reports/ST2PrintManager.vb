' Fills a Crystal report's formula fields from a hashtable of caller values plus the current login
' ID, then sends the report, bound to the DataSet in DSet, to one destination. The destination is
' picked by OutType: a printer, a modal preview, a file on disk, or a raw DataSet viewer.
' OutPutData is the only public entry point, and it always fills the formulas before dispatching.
' RptObj, DSet, OutType and RptKeyCd must already be set. Derived classes supply the report
' through CreateRptInstance and the middle part of file names through GetOutFileId.
Option Explicit On

Imports System.IO
Imports CrystalDecisions.CrystalReports.Engine
Imports CrystalDecisions.ReportSource
Imports CrystalDecisions.Shared
Imports DORTAZO.Common.App

Namespace Reports
    Public Class ST2PrintManager

#Region "定数"
        ''' <summary>
        ''' A formula with exactly this name gets the login ID instead of a hashtable value, even if
        ''' the hashtable has an entry for it.
        ''' </summary>
        Const LoginIdField As String = "STLOGINID" 'ログインIDの数式項目
#End Region

#Region "メンバー変数"
        ''' <summary>
        ''' Forms the last part of every exported file name, just before the extension.
        ''' </summary>
        Protected RptKeyCd As String '帳票キーコード
        Protected DSet As DataSet '出力を行うデータセット
        Protected RptId As String '帳票ＩＤ
        Protected OutType As ST2OutPutType '出力方法
        ''' <summary>
        ''' Must already hold a report before OutPutData runs, because SetRptItem reads its formula
        ''' fields without checking.
        ''' </summary>
        Protected RptObj As ReportClass 'Crystalのインスタンス
#End Region

#Region "出力関数"
        '機能      :帳票出力を行う
        '返り値    :なし
        '引数      :(In)帳票項目のハッシュテーブル
        Public Sub OutPutData(ByVal RptItemHt As Hashtable)
            '帳票項目の値をセットする
            SetRptItem(RptItemHt)
            '----------------------------
            ' 各出力メソッドを起動する
            '----------------------------
            Try
                ' An OutType value matching no case does nothing and shows no message.
                Select Case OutType
                    Case ST2OutPutType.CrToPrinter : OutPutCRDefToPrinter()
                    Case ST2OutPutType.CrToAcrobatReader : OutPutCRDefToAcrobatReader()
                    Case ST2OutPutType.CrToExcel : OutPutCRDefToExcel()
                    Case ST2OutPutType.CrToWord : OutPutCRDefToWord()
                    Case ST2OutPutType.CrToPreview : OutPutCRDefToPreview()
                    Case ST2OutPutType.CrToHTML40 : OutPutCRDefToHTML40()
                    Case ST2OutPutType.ToCsvFile : OutPutCsv()
                    Case ST2OutPutType.ToTextFile : OutPutText()
                    ' Shows the DataSet as raw data, without the report, so the formula values set
                    ' above do not appear here.
                    Case ST2OutPutType.ToDebugWindow
                        Dim NewForm As New Tools.DataSetViewer(DSet)
                        NewForm.Show()
                End Select
            Catch ex As System.IO.IOException
                'IO Exceptionの場合、エラーメッセージを出してかえる
                MessageBox.Show("出力対象のファイルは現在開かれています。" & ControlChars.CrLf & "ファイルを閉じてから再出力をしてください。")
            Catch ex As System.Exception
                ' Errors other than IOException go back to the caller; only IOException from a
                ' file export is turned into a message.
                Throw ex
            End Try
        End Sub
#End Region

#Region "帳票項目設定関数"
        '機能      :帳票項目にデータを埋め込む
        '返り値    :なし
        '引数      :(In)帳票項目のハッシュテーブル
        Private Sub SetRptItem(ByVal RptItemHt As Hashtable)


            ' Walks every formula in the report by index; any formula not handled below keeps the
            ' text defined in the report.
            Dim i As Integer = 0
            '数式項目をチェック
            For i = 0 To CType(RptObj.DataDefinition.FormulaFields, SCRCollection).Count - 1
                Dim RptFormulaName As String 'Reportデフォルトの数式項目名称を一時格納
                Dim FmItem As FormulaFieldDefinition '帳票項目の情報を一時格納

                FmItem = RptObj.DataDefinition.FormulaFields.Item(i)
                RptFormulaName = FmItem.Name

                ' ログインIDをセットする
                Select Case RptFormulaName
                    ' The login ID is wrapped in quotes with a space inside each quote, so it
                    ' becomes a Crystal string literal.
                    Case LoginIdField
                        FmItem.Text = "' " & ST2App.GetSystemInfo.GetLoginId & " '"
                    Case Else
                        ' Only keys that match a formula name exactly are used; extra hashtable
                        ' entries are ignored.
                        If RptItemHt.ContainsKey(FmItem.Name) = True Then
                            ' Prefixing "" turns a Nothing value into an empty string. Doubling
                            ' single quotes keeps the value a valid Crystal string literal, so a'b
                            ' becomes 'a''b'.
                            FmItem.Text = "'" & Replace(CStr("" & RptItemHt(FmItem.Name)), "'", "''") & "'"
                        End If
                End Select
            Next

        End Sub
#End Region

#Region "各出力パターン設定関数"
        '出力関数
        '---- CR to プリンタ -------------------------------
        Private Sub OutPutCRDefToPrinter()
            ' The dialog is used only to choose a printer; Crystal does the printing itself, not
            ' the PrintDocument.
            Dim DlgNew As New PrintDialog
            Dim PrintCLS As New Printing.PrintDocument

            ' データセットをCRインスタンスに関連づける
            RptObj.SetDataSource(DSet)

            ' Attaching the document gives the dialog printer settings to show and edit.
            DlgNew.Document = PrintCLS
            ' If the user cancels, nothing is printed and no error is raised.
            If DlgNew.ShowDialog = DialogResult.OK Then
                PrintCLS.PrinterSettings = DlgNew.PrinterSettings
                ' Only the chosen printer name is passed to Crystal, so other dialog choices such
                ' as copies or page range have no effect.
                RptObj.PrintOptions.PrinterName = DlgNew.PrinterSettings.PrinterName
                ' Prints one copy, not collated; start and end page 0 tells Crystal to print all
                ' pages.
                RptObj.PrintToPrinter(1, False, 0, 0)
            End If

            DlgNew = Nothing
            PrintCLS = Nothing
        End Sub

        '---- CR to プレビュー -------------------------------
        Private Sub OutPutCRDefToPreview()
            ' Each preview uses a new form, which is disposed once the modal dialog closes.
            Dim PreForm As New ST2PreviewForm

            ' データセットをCRインスタンスに関連づける
            RptObj.SetDataSource(DSet)
            ' The report, already bound to the DataSet, becomes the source shown by the form's
            ' viewer control.
            PreForm.CRV_PRV01.ReportSource = RptObj
            ' Blocks until the user closes the preview, so the Dispose after it runs only then.
            PreForm.ShowDialog()

            'インスタンスを破棄する
            PreForm.Dispose()
            PreForm = Nothing
        End Sub

        '---- CR to Acrobat Reader (PDF) -------------------------------
        Private Sub OutPutCRDefToAcrobatReader()
            ' データセットをCRインスタンスに関連づける
            RptObj.SetDataSource(DSet)

            '出力ファイル設定
            Dim FilePath As String = ST2App.GetSystemInfo.GetOutPutPath & "\" & _
                                     ST2App.GetSystemInfo.GetLoginId & "_" & _
                                     GetOutFileId() & "_" & _
                                     RptKeyCd & _
                                     ".pdf"

            ' CrystalReportsを指定された形式で出力する。
            RptObj.ExportToDisk(ExportFormatType.PortableDocFormat, FilePath)
        End Sub

        '---- CRV to Excel -------------------------------
        Private Sub OutPutCRDefToExcel()
            ' データセットをCRインスタンスに関連づける
            RptObj.SetDataSource(DSet)

            '出力ファイル設定
            Dim FilePath As String = ST2App.GetSystemInfo.GetOutPutPath & "\" & _
                                     ST2App.GetSystemInfo.GetLoginId & "_" & _
                                     GetOutFileId() & "_" & _
                                     RptKeyCd & _
                                     ".xls"

            ' CrystalReportsを指定された形式で出力する。
            RptObj.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.Excel, FilePath)
        End Sub

        '---- CRV to Word -------------------------------
        Private Sub OutPutCRDefToWord()
            ' データセットをCRインスタンスに関連づける
            RptObj.SetDataSource(DSet)

            '出力ファイル設定
            Dim FilePath As String = ST2App.GetSystemInfo.GetOutPutPath & "\" & _
                                     ST2App.GetSystemInfo.GetLoginId & "_" & _
                                     GetOutFileId() & "_" & _
                                     RptKeyCd & _
                                     ".doc"

            ' CrystalReportsを指定された形式で出力する。
            RptObj.ExportToDisk(CrystalDecisions.[Shared].ExportFormatType.WordForWindows, FilePath)
        End Sub

        '---- CRV to HTML 4.0 -------------------------------
        Private Sub OutPutCRDefToHTML40()
            ' データセットをCRインスタンスに関連づける
            RptObj.SetDataSource(DSet)

            '出力ファイル設定
            Dim FilePath As String = ST2App.GetSystemInfo.GetOutPutPath & "\" & _
                                     ST2App.GetSystemInfo.GetLoginId & "_" & _
                                     GetOutFileId() & "_" & _
                                     RptKeyCd & _
                                     ".html"

            ' CrystalReportsを指定された形式で出力する。
            RptObj.ExportToDisk(ExportFormatType.HTML40, FilePath)
        End Sub

        'テキストに出力する
        Private Sub OutPutText()
            ' データセットをCRインスタンスに関連づける
            RptObj.SetDataSource(DSet)

            '出力ファイル設定
            Dim FilePath As String = ST2App.GetSystemInfo.GetOutPutPath & "\" & _
                                     ST2App.GetSystemInfo.GetLoginId & "_" & _
                                     GetOutFileId() & "_" & _
                                     RptKeyCd & _
                                     ".txt"

            ' CrystalReportsを指定された形式で出力する。
            RptObj.ExportToDisk(ExportFormatType.Text, FilePath)
        End Sub

        'CSVに出力する
        Private Sub OutPutCsv()
            ' データセットをCRインスタンスに関連づける
            RptObj.SetDataSource(DSet)

            '出力ファイル設定
            Dim FilePath As String = ST2App.GetSystemInfo.GetOutPutPath & "\" & _
                                     ST2App.GetSystemInfo.GetLoginId & "_" & _
                                     GetOutFileId() & "_" & _
                                     RptKeyCd & _
                                     ".csv"

            ' CrystalReportsを指定された形式で出力する。
            RptObj.ExportToDisk(ExportFormatType.CharacterSeparatedValues, FilePath)
        End Sub
#End Region

#Region "仮想関数(必要な派生クラス側で定義する)"
        'CreateReportInstance
        '機能      :対象の印刷クラスをインスタンス化する
        '返り値    :CrystalReportの参照
        '引数      :なし
        Protected Overridable Function CreateRptInstance() As ReportClass
            '通常は何もしない
            '派生クラス側で、帳票クラスをしかるべきインスタンスに関連つけるメソッド
        End Function

        ' GetOutFileId
        '機能      :オリジナルファイルを識別するためのユニークIDを返す
        '返り値    :オブジェクト
        '引数      :なし
        Protected Overridable Function GetOutFileId() As Object
            '通常は何もしない
            '派生クラス側で、ユニークIDを返したい場合にオーバーライドする
        End Function
#End Region

    End Class
End Namespace
