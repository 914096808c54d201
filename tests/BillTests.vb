' Document events raised by the host part on sales order 1, and the schemes they run.
Public Class BillTests
    ''' <summary>
    ''' xUnit builds a new BillTests for each Fact, so NewHost runs once per test and no test sees
    ''' another test's connection through this field.
    ''' </summary>
    Private ReadOnly Cnn As EasyDBConnection = NewHost()

    <Fact>
    Public Sub CheckEvent_QueuesTheSchemesExpandedMessage()
        BillAction(Cnn, "check", 1, "1")
        Assert.Equal({"0|zhangsan|张三|华为|订单SO-0001已通过一审"}, Queued(Cnn))
    End Sub

    <Fact>
    Public Sub SaveEvent_ExpandsFieldsGridsVariables_AndSendsToEachListedReceiver()
        BillAction(Cnn, "save", 1, "")
        ' The expected text takes today's date from Now, so it only matches when the message was
        ' built on the same day as this line runs. The bracketed 备注 is expected back literally
        ' rather than replaced.
        Dim text As String = "订单SO-0001已保存：客户华为，明细螺丝×100 螺母×200，首行螺丝，日期" & Format(Now, "yyyy-MM-dd") & "，[备注]"
        ' Four expected rows share the same text and differ only in their first two fields.
        ' Assert.Equal compares the sequences item by item, so the queue must list the receivers
        ' in exactly this order.
        Assert.Equal({"0|zhangsan|||", "1|2|||", "2|1|||", "3|@all|||"}.Select(Function(r) r & text), Queued(Cnn))
    End Sub

    <Fact>
    Public Sub ReturnAndUncheck_RunTheirOwnSchemes_WithKeyedNameAndCorpQueries()
        BillAction(Cnn, "return", 1, "1")
        Assert.Equal({"0|zhangsan|||订单SO-0001一审被退回"}, Queued(Cnn))
        ' Emptying the queue table between the two actions makes the next assertion see only what
        ' uncheck queued.
        Cnn.Execute("Delete from t_WeiXin_New")
        BillAction(Cnn, "uncheck", 1, "1")
        Assert.Equal({"0|zhangsan|张三|华东组|订单SO-0001已反审核", "0|lisi|李四|销售部门|订单SO-0001已反审核", "0|zhaoliu|赵六|华东组|订单SO-0001已反审核"}, Queued(Cnn))
    End Sub

    <Fact>
    Public Sub SqlTemplates_EncodeFieldValues_AndAnUnclosedBracketStaysText()
        ' The doubled quote is SQL escaping, so the customer becomes O'Brien. The expected row
        ' shows the quote surviving the select template.
        Cnn.Execute("Update t_SaleOrder Set FCustomer='O''Brien'")
        ' FContent ends with an opening bracket that has no closing one, and the expected content
        ' keeps it as plain text.
        Cnn.Execute("Update t_WeiXin_Scheme Set FReceiveCorp='select ''[FCustomer]''', FContent='[FBillNo] [FCustomer' Where FSchemeID='S02'")
        BillAction(Cnn, "check", 1, "1")
        Assert.Equal({"0|zhangsan|张三|O'Brien|SO-0001 [FCustomer"}, Queued(Cnn))
    End Sub

    <Fact>
    Public Sub CommandClick_TracksReplies_ReportsQueued_AndAsksBeforeResending()
        Dim said As New List(Of String)
        BillAction(Cnn, "command", 1, "催办")
        ' Aggregate joins the six columns of the first queued row with "|", so an empty column
        ' appears as nothing between two bars.
        Assert.Equal("S05|1||||单据系统", Cnn.GetDataTable("Select FSchemeID,FProcItemID,FProcUserID,FDynReplyKeys,FToCorp,FSrcModule from t_WeiXin_New").Rows(0).ItemArray.Aggregate(Function(a, b) a & "|" & b))
        ' The first command's row is still in t_WeiXin_New, so this second click only gets the
        ' pending-buffer notice, which is answered with OK.
        Drive(Sub() BillAction(Cnn, "command", 1, "催办"), OnMessage(DialogResult.OK, said))
        ' Copying the row into t_WeiXin_His, with getdate() as an extra last column, and emptying
        ' the queue makes the later clicks ask whether to resend instead.
        Cnn.Execute("Insert Into t_WeiXin_His Select *,getdate() from t_WeiXin_New; Delete from t_WeiXin_New")
        Drive(Sub() BillAction(Cnn, "command", 1, "催办"), OnMessage(DialogResult.No, said))
        ' Answering No to the resend question leaves the queue empty.
        Assert.Empty(Queued(Cnn))
        Drive(Sub() BillAction(Cnn, "command", 1, "催办"), OnMessage(DialogResult.Yes, said))
        Assert.Equal({"0|lisi|李四||请尽快处理订单SO-0001，回复1同意"}, Queued(Cnn))
        ' said collects every prompt in order: one pending notice, then the resend question once
        ' for the No answer and once for the Yes answer.
        Assert.Equal({"该微信已在待发送缓冲区！[如果微信长时间处于待发送缓冲区则请检查微信发送模块是否正常。]", "该微信已发送，是否重新发送？", "该微信已发送，是否重新发送？"}, said)
    End Sub
End Class
