' Importing receivers from Excel through frmSend's button.
Public Class ImportTests
    ''' <summary>
    ''' The step fills the only TextBox with a workbook next to the test assembly and clicks the
    ''' button captioned 导入. On success the stub sets DialogResult, which closes a modal form. On
    ''' failure it returns without doing so, and the form stays open.
    ''' </summary>
    Private Shared Function Import(ByVal Workbook As String) As [Step]
        Return OnForm(Of Easy.Win.EasyGrid.frmImportFromExcel)(Sub(x)
                                                                   x.Controls.OfType(Of TextBox).Single().Text = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Workbook)
                                                                   x.Controls.OfType(Of Button).Single(Function(b) b.Text = "导入").PerformClick()
                                                                   ' This close is only reached on the failure path,
                                                                   ' such as the unmatched sheet. Without it, that
                                                                   ' dialog would stay open.
                                                                   If x.Visible Then x.Close()
                                                               End Sub)
    End Function

    <Fact>
    Public Sub ExcelImport_AppendsMatchedColumns_ThenSendQueuesEachUser()
        Dim cnn As EasyDBConnection = NewHost()
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     f.btnImportFromExcel.PerformClick()
                                     f.cmbAgent.SelectedIndex = 1
                                     f.txtRespMsg.Text = "请查收"
                                     f.btnSend.PerformClick()
                                     f.Close()
                                 End Sub),
              Import("receivers.xlsx"), OnMessage(DialogResult.OK, Nothing))
        ' The queued content keeps the "text:text:" prefix. The stub's BuildSendMsg removes that
        ' prefix only when building the outgoing message.
        Assert.Equal({"0|zhangsan|张三|总部|text:text:请查收", "0|lisi|李四|销售部|text:text:请查收"}, Queued(cnn))
    End Sub

    <Fact>
    Public Sub ExcelImport_SheetMatchingNoColumn_SaysSoAndAddsNothing()
        NewHost()
        Dim said As New List(Of String)
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     f.btnImportFromExcel.PerformClick()
                                     ' When no header title matches, the stub shows its message
                                     ' and returns before any Rows.Add, so the receiver grid stays
                                     ' empty.
                                     Assert.Equal(0, f.gridReceiveUserID.Rows.Count)
                                     f.Close()
                                 End Sub),
              Import("unmatched.xlsx"), OnMessage(DialogResult.OK, said))
        ' The only prompt expected is the stub's no-matching-header message, which is answered
        ' with OK.
        Assert.Equal({"表头没有与表格列对应的标题。"}, said)
    End Sub
End Class
