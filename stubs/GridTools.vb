' Stand-ins for the host's grid tools (Easy.Win.EasyGrid): find a row by text, and import rows
' from an Excel sheet (read with ExcelDataReader).
Imports System.IO
Imports ExcelDataReader

Namespace Easy.Win.EasyGrid
    Public Class frmPointFind
        Inherits Form

        Public Property Grid As DataGridView
        Friend WithEvents txtFind As New TextBox With {.Location = New Point(12, 12), .Width = 200}
        Friend WithEvents btnFind As New Button With {.Text = "查找下一个", .Location = New Point(220, 10), .Width = 90}

        Public Sub New()
            Text = "定位"
            ClientSize = New Size(322, 44)
            FormBorderStyle = FormBorderStyle.FixedToolWindow
            Controls.AddRange(New Control() {txtFind, btnFind})
            AcceptButton = btnFind
        End Sub

        ' Moves to the next visible row after the current one that holds the text, from the top
        ' again past the last row.
        Private Sub btnFind_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFind.Click
            Dim start As Integer = If(Grid.CurrentRow Is Nothing, -1, Grid.CurrentRow.Index)
            For k As Integer = 1 To Grid.Rows.Count
                Dim row As DataGridViewRow = Grid.Rows((start + k) Mod Grid.Rows.Count)
                If row.Visible AndAlso row.Cells.Cast(Of DataGridViewCell).Any(Function(c) InStr(CStr(c.Value & ""), txtFind.Text, CompareMethod.Text) > 0) Then
                    Grid.CurrentCell = row.Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
                    Return
                End If
            Next
            MsgBox("找不到""" & txtFind.Text & """。", MsgBoxStyle.Information, "定位")
        End Sub
    End Class

    Public Class frmImportFromExcel
        Inherits Form

        Public Property Grid As DataGridView
        Friend WithEvents txtFile As New TextBox With {.Location = New Point(12, 12), .Width = 300}
        Friend WithEvents btnBrowse As New Button With {.Text = "浏览...", .Location = New Point(320, 10)}
        Friend WithEvents btnImport As New Button With {.Text = "导入", .Location = New Point(160, 44)}
        Friend WithEvents btnCancel As New Button With {.Text = "取消", .Location = New Point(245, 44), .DialogResult = DialogResult.Cancel}

        Public Sub New()
            Text = "Excel导入"
            ClientSize = New Size(410, 78)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterParent
            Controls.AddRange(New Control() {txtFile, btnBrowse, btnImport, btnCancel})
            CancelButton = btnCancel
        End Sub

        Private Sub btnBrowse_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnBrowse.Click
            Using dlg As New OpenFileDialog With {.Filter = "Excel文件|*.xlsx;*.xls"}
                If dlg.ShowDialog(Me) = DialogResult.OK Then txtFile.Text = dlg.FileName
            End Using
        End Sub

        ' The first sheet's header row is matched to the grid's columns by name or caption; each
        ' row after it is appended. A file that cannot be read, or whose header matches no
        ' column, changes nothing.
        Private Sub btnImport_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnImport.Click
            Dim rows As New List(Of Object())
            Try
                Using stream As FileStream = File.OpenRead(txtFile.Text), reader As IExcelDataReader = ExcelReaderFactory.CreateReader(stream)
                    While reader.Read()
                        Dim values(reader.FieldCount - 1) As Object
                        reader.GetValues(values)
                        rows.Add(values)
                    End While
                End Using
            Catch ex As Exception
                MsgBox("无法读取文件：" & ex.Message, MsgBoxStyle.Exclamation, Text)
                Return
            End Try
            Dim map As New Dictionary(Of Integer, DataGridViewColumn)
            If rows.Count > 0 Then
                For i As Integer = 0 To rows(0).Length - 1
                    Dim title As String = Trim(CStr(rows(0)(i) & ""))
                    For Each c As DataGridViewColumn In Grid.Columns
                        If title <> "" AndAlso (String.Compare(c.Name, title, True) = 0 OrElse String.Compare(c.HeaderText, title, True) = 0) Then map(i) = c
                    Next
                Next
            End If
            If map.Count = 0 Then
                MsgBox("表头没有与表格列对应的标题。", MsgBoxStyle.Exclamation, Text)
                Return
            End If
            For Each values As Object() In rows.Skip(1)
                Dim r As Integer = Grid.Rows.Add()
                For Each m In map
                    Grid.Rows(r).Cells(m.Value.Index).Value = If(values(m.Key) Is Nothing, Nothing, CStr(values(m.Key)))
                Next
            Next
            DialogResult = DialogResult.OK
        End Sub
    End Class
End Namespace
