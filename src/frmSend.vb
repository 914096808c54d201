' A WinForms form for composing a text message and sending it through SendWeiXinMsg to chosen
' users, to chosen groups, or to everyone, for one app and one or all of its agents. On load, the
' app combo is filled from t_weixin. Selecting the first app raises SelectedIndexChanged, and that
' handler refills the agent combo. The recipient grids are filled through selection dialogs or an
' Excel import. The send handler checks the inputs, builds the payload with the RespMsg getter,
' and loops over the agents and recipients.
Option Explicit On

Imports Easy.Win.EasyUser
Imports Easy.Win.EasyGrid

Imports Easy.QyWeiXin.Util
Imports Easy.Win.DB

Friend Class frmSend

    Private Sub frmSend_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)

        ' Only FType=1 rows are listed, ordered by FIndex. FWeiXinID is the shown text and FAppID
        ' is the item value used by every later query and send call.
        Dim dtmp As DataTable = Cnn.GetDataTable("Select FAppID,FWeiXinID from t_weixin where FType=1 order by FIndex")
        Dim drow As DataRow
        For Each drow In dtmp.Rows
            cmbAppID.AddItem(CStr(drow("FWeiXinID")), drow("FAppID"))
        Next
        dtmp.Dispose()
        dtmp = Nothing

        ' Setting index 0 fires cmbAppID_SelectedIndexChanged, so the agent list for the first app
        ' is loaded here. With no app rows, the agent combo is never filled.
        If cmbAppID.Items.Count > 0 Then
            cmbAppID.SelectedIndex = 0
        End If
    End Sub


    Private Sub cmbAppID_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbAppID.SelectedIndexChanged
        cmbAgent.Clear()
        ' This leading entry carries a Nothing value. btnSend_Click reads Nothing as "every
        ' agent", which is why its agent loop starts at index 1.
        cmbAgent.AddItem("所有应用", Nothing)
        ' Appending "" turns a Nothing value into an empty string. Doubling single quotes keeps an
        ' app ID containing an apostrophe inside the SQL literal.
        Dim dtmp As DataTable = Cnn.GetDataTable("Select FAgentID,FAgentName from t_weixin_agent where FAppID='" & Replace(CStr(cmbAppID.SelectedValue & ""), "'", "''") & "' Order By FIndex")
        Dim drow As DataRow
        For Each drow In dtmp.Rows
            cmbAgent.AddItem(CStr(drow("FAgentName")), drow("FAgentID"))
        Next
        dtmp.Dispose()
        dtmp = Nothing

        If cmbAgent.Items.Count > 0 Then
            cmbAgent.SelectedIndex = 0
        End If
    End Sub

    '文字:text:而已
    Public Property RespMsg() As String
        Get
            ' The payload has the form type:subtype:body, so typing "hello" yields
            ' "text:text:hello".
            Return "text:text:" & txtRespMsg.Text
        End Get
        Set(ByVal value As String)
            ' Parsing "text:text:hello" works like this: the first segment is "text", the
            ' remainder is "text:hello", the second segment is "text", and the body is "hello".
            ' Any other message type leaves the text box and the tab unchanged.
            If value <> "" Then
                Dim i As Integer = value.IndexOf(":")
                Dim strMsgType As String = value.Substring(0, i)
                If strMsgType = "text" Then
                    value = value.Substring(i + 1)
                    i = value.IndexOf(":")
                    Dim strParent As String = value.Substring(0, i)
                    If strParent = "text" Then
                        txtRespMsg.Text = value.Substring(i + 1)
                    End If
                    Me.C1DockingTab1.SelectedIndex = 0
                End If
            Else
                Me.C1DockingTab1.SelectedIndex = 0
            End If
        End Set
    End Property

    Private Sub rdoToObjType_ValueChanged(ByVal sender As Object, ByVal e As Easy.Win.Input.ValueChangedEventArgs) Handles rdoToObjType.ValueChanged
        ' Radio value 0 shows the user panel and value 1 shows the group panel. Any other value
        ' hides both.
        Me.pnlReceiverOpenID.Visible = e.NewValue = 0
        Me.pnlReceiveGroup.Visible = e.NewValue = 1
    End Sub

    Private Sub btnAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAdd.Click
        Dim dlg As New frmSelUserID
        dlg.AppID = CStr(Me.cmbAppID.SelectedValue)
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To dlg.EasyGrid1.Rows.Count - 1
                ' Only rows selected in the dialog are copied. FindRow returning -1 means the user
                ' ID is not yet in the grid, so repeats are skipped.
                If dlg.EasyGrid1.Rows(i).Selected AndAlso Me.gridReceiveUserID.FindRow(dlg.EasyGrid1(i, "FUserID"), 0, "FUserID") = -1 Then
                    Dim _Row As Easy.Win.EasyGrid.EasyGrid.RowCollection.Row = Me.gridReceiveUserID.Rows.Add
                    _Row("FUserID") = dlg.EasyGrid1(i, "FUserID")
                    _Row("FName") = dlg.EasyGrid1(i, "FName")
                    ' The corporation column is filled from the dialog's FBoundERPItemName field.
                    _Row("FCorp") = dlg.EasyGrid1(i, "FBoundERPItemName")
                End If
            Next
        End If
        dlg.Dispose()
    End Sub

    Private Sub btnRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemove.Click
        If Me.gridReceiveUserID.Rows.Count > 0 Then
            Me.gridReceiveUserID.Rows.Delete()
        End If
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        If Me.gridReceiveUserID.Rows.Count > 0 Then
            ' Reset empties the whole grid, so it runs only after the user confirms.
            If MsgBox("确定清空接收对象？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "提示") = MsgBoxResult.Yes Then
                Me.gridReceiveUserID.Reset()
            End If
        End If
    End Sub

    Private Sub btnImportFromExcel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnImportFromExcel.Click
        Dim dlg As New frmImportFromExcel
        ' The dialog is handed the grid itself, so imported rows go straight into
        ' gridReceiveUserID.
        dlg.Grid = Me.gridReceiveUserID
        dlg.ShowDialog()
        dlg.Dispose()
    End Sub

    Private Sub btnAddGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddGroup.Click
        Dim dlg As New frmSelGroup
        dlg.AppID = CStr(Me.cmbAppID.SelectedValue)
        If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            For i As Integer = 0 To dlg.EasyGrid1.Rows.Count - 1
                If dlg.EasyGrid1.Rows(i).Selected AndAlso Me.gridReceiveGroup.FindRow(dlg.EasyGrid1(i, "FGroupID"), 0, "FGroupID") = -1 Then
                    Dim _Row As Easy.Win.EasyGrid.EasyGrid.RowCollection.Row = Me.gridReceiveGroup.Rows.Add
                    _Row("FGroupID") = dlg.EasyGrid1(i, "FGroupID")
                    _Row("FGroupName") = dlg.EasyGrid1(i, "FGroupName")
                End If
            Next
        End If
        dlg.Dispose()
        dlg = Nothing
    End Sub

    Private Sub btnRemoveGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveGroup.Click
        If Me.gridReceiveGroup.Rows.Count > 0 Then
            Me.gridReceiveGroup.Rows.Delete()
        End If
    End Sub

    Private Sub btnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSend.Click
        ' In Visual Basic a Nothing value compares equal to "", so an empty app combo is stopped
        ' here too.
        If Me.cmbAppID.SelectedValue = "" Then
            MsgBox("请先完善企业号信息！", MsgBoxStyle.Exclamation, "提示")
            Me.cmbAppID.Focus()
            Exit Sub
        End If

        If Me.txtRespMsg.Text = "" Then
            MsgBox("请输入发送消息！", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "提示")
            Exit Sub
        End If
        Dim strRespMsg As String = Me.RespMsg

        ' A Nothing agent value is the leading "all" entry. The loop then runs over every real
        ' agent, from index 1 to the last item. When no agents exist, 1 To 0 runs no iterations
        ' and nothing is sent.
        If IsNothing(Me.cmbAgent.SelectedValue) Then
            For i As Short = 1 To CShort(Me.cmbAgent.Items.Count - 1)
                ' Each agent receives one call per listed user, so 2 agents and 3 users make 6
                ' calls. Group mode passes 1 with each group ID.
                If Me.rdoToObjType.Value = 0 AndAlso Me.gridReceiveUserID.Rows.Count > 0 Then
                    For j As Integer = 0 To Me.gridReceiveUserID.Rows.Count - 1
                        Call SendWeiXinMsg(CStr(Me.cmbAppID.SelectedValue), CInt(Me.cmbAgent.ItemValue(i)), CStr(Me.gridReceiveUserID(j, "FUserID")), CStr(Me.gridReceiveUserID(j, "FName")), CStr(Me.gridReceiveUserID(j, "FCorp")), strRespMsg)
                    Next
                ElseIf Me.rdoToObjType.Value = 1 AndAlso Me.gridReceiveGroup.Rows.Count > 0 Then
                    For j As Integer = 0 To Me.gridReceiveGroup.Rows.Count - 1
                        Call SendWeiXinMsg(CStr(Me.cmbAppID.SelectedValue), CInt(Me.cmbAgent.ItemValue(i)), 1, CStr(Me.gridReceiveGroup(j, "FGroupID")), CStr(Me.gridReceiveGroup(j, "FGroupName")), "", strRespMsg)
                    Next
                Else
                    ' This branch is also reached when the chosen mode's grid is empty, so the
                    ' message then goes to "@all" with 3 as the target kind.
                    Call SendWeiXinMsg(CStr(Me.cmbAppID.SelectedValue), CInt(Me.cmbAgent.ItemValue(i)), 3, "@all", "", "", strRespMsg)
                End If
            Next
        ElseIf Me.rdoToObjType.Value = 0 AndAlso Me.gridReceiveUserID.Rows.Count > 0 Then
            For j As Integer = 0 To Me.gridReceiveUserID.Rows.Count - 1
                ' This is the single-agent path. It uses the same user, group and "@all" rules as
                ' above, but with the agent's own value.
                Call SendWeiXinMsg(CStr(Me.cmbAppID.SelectedValue), CInt(Me.cmbAgent.SelectedValue), CStr(Me.gridReceiveUserID(j, "FUserID")), CStr(Me.gridReceiveUserID(j, "FName")), CStr(Me.gridReceiveUserID(j, "FCorp")), strRespMsg)
            Next
        ElseIf Me.rdoToObjType.Value = 1 AndAlso Me.gridReceiveGroup.Rows.Count > 0 Then
            For j As Integer = 0 To Me.gridReceiveGroup.Rows.Count - 1
                Call SendWeiXinMsg(CStr(Me.cmbAppID.SelectedValue), CInt(Me.cmbAgent.SelectedValue), 1, CStr(Me.gridReceiveGroup(j, "FGroupID")), CStr(Me.gridReceiveGroup(j, "FGroupName")), "", strRespMsg)
            Next
        Else
            Call SendWeiXinMsg(CStr(Me.cmbAppID.SelectedValue), CInt(Me.cmbAgent.SelectedValue), 3, "@all", "", "", strRespMsg)
        End If

        ' This notice is shown once, after all the send calls have returned.
        MsgBox("消息已成功委托服务器进行发送！", MsgBoxStyle.Information Or MsgBoxStyle.OkOnly, "提示")
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

End Class
