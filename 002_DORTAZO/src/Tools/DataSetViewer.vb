Namespace Tools
''' <summary>
''' DataSetの内容（テーブルごとの行と列）を表示するフォーム
''' </summary>
Public Class DataSetViewer
    Inherits Form

    Friend WithEvents TC_Tables As New TabControl

    Public Sub New(ByVal dsData As DataSet)
        MyBase.New()

        Me.Text = "DataSetViewer - " & dsData.DataSetName
        Me.Size = New Size(640, 400)
        TC_Tables.Dock = DockStyle.Fill
        Me.Controls.Add(TC_Tables)

        ' テーブルごとにタブを作成し、グリッドに表示する
        For Each dtTable As DataTable In dsData.Tables
            ' The tab shows the table name and its row count, for example "ORDERS (12)". The count
            ' is fixed when the form is built.
            Dim tpPage As New TabPage(dtTable.TableName & " (" & dtTable.Rows.Count & ")")
            Dim dgvTable As New DataGridView
            dgvTable.Dock = DockStyle.Fill
            ' Read-only and with no new-row line, so the viewer cannot change the data it shows.
            dgvTable.ReadOnly = True
            dgvTable.AllowUserToAddRows = False
            dgvTable.DataSource = dtTable
            tpPage.Controls.Add(dgvTable)
            TC_Tables.TabPages.Add(tpPage)
        Next
    End Sub

End Class
End Namespace
