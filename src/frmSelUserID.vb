''' <summary>
''' Lets the user pick users of one app from a grid, filtered by either of two trees: a group tree
''' built from t_weixin_usergroup and a tree of bound ERP items. AppID must be set before the form
''' loads, because every query and every EasyGrid1.Retrieve call passes it. Choosing a node in
''' either tree reloads the grid through Retrieve with a WHERE fragment. A double-click or the
''' select-return command closes the form with DialogResult OK, and the grid keeps its selected
''' rows.
''' </summary>
Friend Class frmSelUserID

    Friend AppID As String

    Private Sub frmSelUserID_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyUser.ReadGridSetting(EasyGrid1, "weixin_qyusers_sel")

        ' The root node is keyed "1" and shows the name of group 1. Only its direct children are
        ' loaded here.
        Dim n As TreeNode = TreeView1.Nodes.Add("1", Cnn.GetSingleValue("Select FGroupName from t_weixin_usergroup Where FAppID='" & Replace(AppID, "'", "''") & "' And FGroupID=1"))
        Dim dt As DataTable = Cnn.GetDataTable("Select FGroupID,FGroupName from t_weixin_usergroup where FAppID='" & Replace(AppID, "'", "''") & "' And FParentID=1 Order By FIndex")
        For Each row As DataRow In dt.Rows
            ' Each child gets an unnamed placeholder child so that it shows an expand glyph.
            ' TreeView1_AfterExpand replaces the placeholder with the real subgroups.
            n.Nodes.Add(row("FGroupID"), row("FGroupName")).Nodes.Add("")
        Next
        n.Expand()
        dt.Dispose()
        dt = Nothing

        EasyGrid1.Connection = Cnn
        ' FBoundClass holds a list of item class IDs that goes straight into an In clause. When it
        ' is empty, the ERP tab's visibility is not changed here.
        Dim ClsList As String = Cnn.GetSingleValue("Select isnull(FBoundClass,'') from t_weixin where FAppID='" & Replace(AppID, "'", "''") & "'")
        If ClsList <> "" Then
            C1DockingTabPage2.TabVisible = True
            BasicTreeView1.AttachFilter = "t_item.FItemClassID In (" & ClsList & ")"
            ' The "UnBound" node lets users with no bound ERP item be listed;
            ' BasicTreeView1_AfterSelect checks for this name.
            BasicTreeView1.Nodes(0).Nodes.Add("UnBound", "未绑定的")
        End If
    End Sub

    Private Sub TreeView1_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterExpand
        ' Only the first expansion still finds the unnamed placeholder, so subgroups are queried
        ' once per node. If a group has no subgroups, its node is left with no children.
        If e.Node.FirstNode.Name = "" Then
            e.Node.FirstNode.Remove()
            Dim dt As DataTable = Cnn.GetDataTable("Select FGroupID,FGroupName from t_weixin_usergroup where FAppID='" & Replace(AppID, "'", "''") & "' And FParentID=" & e.Node.Name & " Order By FIndex")
            For Each row As DataRow In dt.Rows
                e.Node.Nodes.Add(row("FGroupID"), row("FGroupName")).Nodes.Add("")
            Next
            dt.Dispose()
            dt = Nothing
        End If
    End Sub

    Private Sub TreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles TreeView1.AfterSelect
        If e.Node.Parent Is Nothing Then
            EasyGrid1.Retrieve(AppID, "1=1")
        Else
            ' FDepartmentID is matched as a pipe-delimited list. For example, "|3|17|" matches
            ' node 17 through '%|17|%' but does not match node 7.
            EasyGrid1.Retrieve(AppID, "a.FDepartmentID like '%|" & e.Node.Name & "|%'")
        End If
    End Sub

    Private Sub cmdGridSet_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdGridSet.Click
        EasyUser.GridSet(EasyGrid1, "weixin_qyusers_sel", False, False, True, True)
    End Sub

    Private Sub cmdSelAll_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelAll.Click
        For i As Integer = 0 To EasyGrid1.Rows.Count - 1
            EasyGrid1.Rows(i).Selected = True
        Next
    End Sub

    Private Sub cmdSelReturn_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdSelReturn.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub BasicTreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles BasicTreeView1.AfterSelect
        ' Root shows all users and UnBound shows users whose bound item is null or 0. A class node
        ' filters by class, and a group node adds a FNodeKey prefix match so nested groups are
        ' included. An item node matches that one bound item.
        If e.Node Is Nothing OrElse e.Node.Parent Is Nothing Then
            EasyGrid1.Retrieve(AppID, "1=1")
        ElseIf e.Node.Name = "UnBound" Then
            EasyGrid1.Retrieve(AppID, "isnull(a.FBoundERPItemID,0)=0")
        ElseIf BasicTreeView1.SelectedItemID = 0 AndAlso BasicTreeView1.SelectedGroupID = 0 Then
            EasyGrid1.Retrieve(AppID, "item.FItemClassID='" & BasicTreeView1.SelectedItemClassID & "'")
        ElseIf BasicTreeView1.SelectedItemID = 0 Then
            EasyGrid1.Retrieve(AppID, "item.FItemClassID='" & BasicTreeView1.SelectedItemClassID & "' And t.FNodeKey like '" & BasicTreeView1.SelectedGroupNodeKey & "%'")
        Else
            EasyGrid1.Retrieve(AppID, "a.FBoundERPItemID=" & BasicTreeView1.SelectedItemID)
        End If
    End Sub

    Private Sub EasyGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.DoubleClick
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub EasyGrid1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles EasyGrid1.MouseUp
        ' The menu opens only on a right click, and only when the grid has rows.
        If e.Button = Windows.Forms.MouseButtons.Right AndAlso EasyGrid1.Rows.Count > 0 Then
            C1ContextMenu1.ShowContextMenu(EasyGrid1, e.Location)
        End If
    End Sub

    Private Sub cmdFilter_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdFilter.Click
        ' The button's pressed state and the grid's filter row are toggled together.
        cmdFilter.Pressed = Not cmdFilter.Pressed
        EasyGrid1.ShowFilterRow = cmdFilter.Pressed
    End Sub

    Private Sub cmdLocate_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdLocate.Click
        Dim f As New frmPointFind()
        f.Grid = EasyGrid1
        ' The find window is modeless and owned by this form, and it works directly on EasyGrid1.
        f.Show(Me)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

End Class
