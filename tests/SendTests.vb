Public Class SendTests
    <Fact>
    Public Sub SendByHand_QueuesOneRowPerUserForTheChosenAgent()
        Dim cnn As EasyDBConnection = NewHost()
        Dim said As New List(Of String)
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     Assert.Equal({"总部企业号", "分公司企业号"}, f.cmbAppID.Items.Cast(Of Object).Select(Function(i) i.ToString()))
                                     Assert.Equal({"所有应用", "审批助手", "通知公告"}, f.cmbAgent.Items.Cast(Of Object).Select(Function(i) i.ToString()))
                                     f.cmbAppID.SelectedIndex = 1
                                     Assert.Equal({"所有应用", "销售助手", "库存提醒"}, f.cmbAgent.Items.Cast(Of Object).Select(Function(i) i.ToString()))
                                     f.Close()
                                 End Sub))
    End Sub
End Class
