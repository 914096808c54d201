' Workflow events raised by the host part on sales order 1.
Public Class OATests
    ''' <summary>
    ''' A fresh NewHost per test instance keeps queue rows from one Fact out of the next.
    ''' </summary>
    Private ReadOnly Cnn As EasyDBConnection = NewHost()

    <Fact>
    Public Sub PassEvent_QueuesTheMessageForTheSubmittersEmployee()
        OAAction(Cnn, "pass", 1, "U12", "U13")
        OAAction(Cnn, "return", 1, "U13", "U12")
        Assert.Equal({"0|zhangsan|||您提交的订单SO-0001已审批通过", "0|lisi|||您提交的订单SO-0001被退回"}, Queued(Cnn))
    End Sub

    <Fact>
    Public Sub SubmitEvent_CarriesTheReferListAndReplyKeys_OnlyForItsStep()
        OAAction(Cnn, "submit", 1, "U13", "U12", "总经理审批")
        ' A submit to a step other than 部门经理审批 is expected to queue nothing.
        Assert.Empty(Queued(Cnn))
        OAAction(Cnn, "submit", 1, "U13", "U12", "部门经理审批")
        ' With t_OA_ReferOrg empty, the stub's GetExamineReferToOrg returns "". The second submit
        ' therefore carries no refer list, and its reply keys field is empty.
        Cnn.Execute("Delete from t_OA_ReferOrg")
        Cnn.Execute("Insert Into t_WeiXin_ReplyWait Values('wxcorpa',1,'O03','lisi')")
        OAAction(Cnn, "submit", 1, "U12", "U13", "部门经理审批")
        Dim rows = Cnn.GetDataTable("Select FToWXUserID,FContent,FSchemeID,FProcItemID,FProcUserID,FDynReplyKeys from t_WeiXin_New Order By rowid").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray))
        Assert.Equal({"zhangsan|订单SO-0001待您审批，请回复参照(A-销售部,B-财务部)|O03|1|U12|A,B" & vbTab & "D01,D02", "lisi|订单SO-0001待您审批，请回复参照|O03|1|U13|"}, rows)
    End Sub
End Class
