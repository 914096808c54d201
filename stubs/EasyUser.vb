' Stand-in for the host's user services (Easy.Win.EasyUser): theming is not rebuilt; grid
' settings are a column chooser whose choice is kept per key in a file of the user's settings.
Imports System.IO

Namespace Easy.Win.EasyUser
    Public Class EasyUser
        ' The host's skin: the stand-in leaves the form's look as it is.
        Public Sub SetSkin(ByVal Form As Form)
        End Sub

        Private Shared Function SettingFile(ByVal Key As String) As String
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "EasyGrid", Key & ".txt")
        End Function

        ' Applies the columns chosen under Key, if any were kept.
        Public Sub ReadGridSetting(ByVal Grid As DataGridView, ByVal Key As String)
            If Not File.Exists(SettingFile(Key)) Then Return
            For Each line As String In File.ReadAllLines(SettingFile(Key))
                Dim parts() As String = Split(line, vbTab)
                If Grid.Columns.Contains(parts(0)) Then Grid.Columns(parts(0)).Visible = parts(1) = "1"
            Next
        End Sub

        ' Lets the user choose the grid's visible columns and keeps the choice under Key.
        Public Sub GridSet(ByVal Grid As DataGridView, ByVal Key As String, ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean)
            Using dlg As New Form With {.Text = "表格设置", .StartPosition = FormStartPosition.CenterParent, .Size = New Size(300, 360), .ShowInTaskbar = False}
                Dim list As New CheckedListBox With {.Name = "lstColumns", .Dock = DockStyle.Fill, .CheckOnClick = True}
                Dim ok As New Button With {.Name = "btnOK", .Text = "确定", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
                For Each c As DataGridViewColumn In Grid.Columns
                    list.Items.Add(c.HeaderText, c.Visible)
                Next
                dlg.Controls.Add(list)
                dlg.Controls.Add(ok)
                dlg.AcceptButton = ok
                If dlg.ShowDialog() <> DialogResult.OK Then Return
                Dim lines As New List(Of String)
                For i As Integer = 0 To Grid.Columns.Count - 1
                    Grid.Columns(i).Visible = list.GetItemChecked(i)
                    lines.Add(Grid.Columns(i).Name & vbTab & If(list.GetItemChecked(i), "1", "0"))
                Next
                Directory.CreateDirectory(Path.GetDirectoryName(SettingFile(Key)))
                File.WriteAllLines(SettingFile(Key), lines)
            End Using
        End Sub
    End Class
End Namespace
