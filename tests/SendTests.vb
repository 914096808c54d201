' Sending by hand from frmSend: corps and agents, receivers, groups, queued rows and warnings.
Public Class SendTests
    ''' <summary>
    ''' Returns each combo item's display text in list order, so the assertions below check both the
    ''' entries and their order.
    ''' </summary>
    Private Shared Function Names(ByVal Combo As ComboBox) As String()
        Return Combo.Items.Cast(Of Object).Select(Function(i) i.ToString()).ToArray()
    End Function

    Private Shared Sub AddUser(ByVal f As frmSend, ByVal UserID As String, ByVal Name As String, ByVal Corp As String)
        Dim row = f.gridReceiveUserID.Rows.Add()
        row("FUserID") = UserID
        row("FName") = Name
        row("FCorp") = Corp
    End Sub

    <Fact>
    Public Sub Dialog_ListsCorpsAndTheSelectedCorpsAgents()
        NewHost()
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     Assert.Equal({"总部企业号", "分公司企业号"}, Names(f.cmbAppID))
                                     Assert.Equal({"所有应用", "审批助手", "通知公告"}, Names(f.cmbAgent))
                                     ' Selecting the second corp refills cmbAgent with that corp's
                                     ' agents, keeping the all-agents entry at index 0.
                                     f.cmbAppID.SelectedIndex = 1
                                     Assert.Equal({"所有应用", "销售助手", "库存提醒"}, Names(f.cmbAgent))
                                     f.Close()
                                 End Sub))
    End Sub

    <Fact>
    Public Sub SendButton_QueuesOneRowPerUserForTheChosenAgent()
        Dim cnn As EasyDBConnection = NewHost()
        Dim said As New List(Of String)
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     AddUser(f, "zhangsan", "张三", "总部")
                                     AddUser(f, "lisi", "李四", "")
                                     f.cmbAgent.SelectedIndex = 2
                                     f.txtRespMsg.Text = "明天开会"
                                     f.btnSend.PerformClick()
                                     f.Close()
                                 End Sub),
              OnMessage(DialogResult.OK, said))
        ' A single message box appears for the two queued rows, so the send reports once per click
        ' rather than once per receiver.
        Assert.Equal({"消息已成功委托服务器进行发送！"}, said)
        ' User receivers queue as type 0, and the message text gets the "text:text:" prefix.
        Assert.Equal({"0|zhangsan|张三|总部|text:text:明天开会", "0|lisi|李四||text:text:明天开会"}, Queued(cnn))
        Assert.Equal(2L, cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='wxcorpa' And FAgentID=2"))
    End Sub

    <Fact>
    Public Sub Groups_PickedOnceEach_SentToEveryAgent_AndEveryoneWhenNoneListed()
        Dim cnn As EasyDBConnection = NewHost()
        Dim pick = OnForm(Of frmSelGroup)(Sub(g)
                                              Assert.Equal(5, g.EasyGrid1.Rows.Count)
                                              g.EasyGrid1.Rows(1).Selected = True
                                              g.EasyGrid1.Rows(2).Selected = True
                                              g.btnSelReturn.PerformClick()
                                          End Sub)
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     ' Value 1 switches the receivers to groups, which swaps the
                                     ' visible panels.
                                     f.rdoToObjType.Value = 1
                                     Assert.True(f.pnlReceiveGroup.Visible)
                                     Assert.False(f.pnlReceiverOpenID.Visible)
                                     f.txtRespMsg.Text = "通知"
                                     ' With no group listed and the all-agents entry chosen, one
                                     ' type-3 "@all" row is queued for each of the corp's two
                                     ' agents.
                                     f.btnSend.PerformClick()
                                     f.btnAddGroup.PerformClick()
                                     f.btnAddGroup.PerformClick()
                                     Assert.Equal(2, f.gridReceiveGroup.Rows.Count)
                                     f.btnSend.PerformClick()
                                     ' Removing current row 0 (group 2) leaves group 3 first.
                                     MakeCurrent(f.gridReceiveGroup, 0)
                                     f.btnRemoveGroup.PerformClick()
                                     Assert.Equal("3", CStr(f.gridReceiveGroup(0, "FGroupID")))
                                     f.Close()
                                 End Sub),
              OnMessage(DialogResult.OK, Nothing), pick, pick, OnMessage(DialogResult.OK, Nothing))
        ' Two @all rows, then 2 groups × 2 agents = 4 group rows of type 1.
        Assert.Equal({"3|@all|||text:text:通知", "3|@all|||text:text:通知", "1|2|销售部||text:text:通知", "1|3|财务部||text:text:通知", "1|2|销售部||text:text:通知", "1|3|财务部||text:text:通知"}, Queued(cnn))
        ' One @all row plus the two group rows sent to agent 2 gives 3.
        Assert.Equal(3L, cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAgentID=2"))
    End Sub

    <Fact>
    Public Sub Send_WarnsWithoutCorpOrText_AndQueuesNothing()
        Dim cnn As EasyDBConnection = NewHost()
        Dim said As New List(Of String)
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     ' With no text entered, the text warning comes before any
                                     ' corp check.
                                     f.btnSend.PerformClick()
                                     f.Close()
                                 End Sub),
              OnMessage(DialogResult.OK, said))
        ' Once t_weixin is emptied, the next dialog has no corp to send from, so entering text
        ' alone still produces a warning.
        cnn.Execute("Delete from t_weixin")
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     f.txtRespMsg.Text = "通知"
                                     f.btnSend.PerformClick()
                                     f.Close()
                                 End Sub),
              OnMessage(DialogResult.OK, said))
        Assert.Equal({"请输入发送消息！", "请先完善企业号信息！"}, said)
        ' Neither warned send queues anything.
        Assert.Empty(Queued(cnn))
    End Sub

    <Fact>
    Public Sub RemoveAndClear_TakeUsersOff_ClearOnlyOnYes()
        NewHost()
        Dim said As New List(Of String)
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     AddUser(f, "zhangsan", "张三", "")
                                     AddUser(f, "lisi", "李四", "")
                                     AddUser(f, "wangwu", "王五", "")
                                     ' Row 1 is lisi, and btnRemove deletes the current row.
                                     MakeCurrent(f.gridReceiveUserID, 1)
                                     f.btnRemove.PerformClick()
                                     Assert.Equal(-1, f.gridReceiveUserID.FindRow("lisi", 0, "FUserID"))
                                     ' Steps answer the first confirmation No, so both remaining
                                     ' rows stay; the second is answered Yes and empties the grid.
                                     f.btnClear.PerformClick()
                                     Assert.Equal(2, f.gridReceiveUserID.Rows.Count)
                                     f.btnClear.PerformClick()
                                     Assert.Equal(0, f.gridReceiveUserID.Rows.Count)
                                     f.Close()
                                 End Sub),
              OnMessage(DialogResult.No, said), OnMessage(DialogResult.Yes, said))
        Assert.Equal({"确定清空接收对象？", "确定清空接收对象？"}, said)
    End Sub
End Class
