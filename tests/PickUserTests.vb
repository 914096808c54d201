' Picking users in frmSelUserID: the organisation tree, the bound master-data tree, the toolbar.
Public Class PickUserTests
    ''' <summary>
    ''' Click returns True only so that it can be used in a Function lambda, as the grid-setting
    ''' step at the end of this class does with Drive.
    ''' </summary>
    Private Shared Function Click(ByVal d As frmSelUserID, ByVal Text As String) As Boolean
        d.C1ToolBar1.Items.Cast(Of ToolStripItem).First(Function(i) i.Text = Text).PerformClick()
        Return True
    End Function

    ''' <summary>
    ''' Listed joins the FUserID of the visible rows, in grid order, with commas. Rows hidden by the
    ''' tree or the filter row are left out, and an empty grid gives "".
    ''' </summary>
    Private Shared Function Listed(ByVal d As frmSelUserID) As String
        Return String.Join(",", Enumerable.Range(0, d.EasyGrid1.Rows.Count).Where(Function(i) CType(d.EasyGrid1, DataGridView).Rows(i).Visible).Select(Function(i) d.EasyGrid1(i, "FUserID")))
    End Function

    ''' <summary>
    ''' Show opens the form modelessly, so a test can work on it directly without Drive. Every
    ''' caller must Close it.
    ''' </summary>
    Private Shared Function Opened() As frmSelUserID
        Dim d As New frmSelUserID With {.AppID = "wxcorpa"}
        d.Show()
        Return d
    End Function

    <Fact>
    Public Sub Add_PicksTheSelectedUsersOfAGroup_AndSkipsOnesListed()
        NewHost()
        Dim users As String() = Nothing
        Drive(Sub() Call New WeiXin().SendWeiXin(),
              OnForm(Of frmSend)(Sub(f)
                                     f.btnAdd.PerformClick()
                                     f.btnAdd.PerformClick()
                                     users = Enumerable.Range(0, f.gridReceiveUserID.Rows.Count).Select(Function(i) CStr(f.gridReceiveUserID(i, "FUserID") & "|" & f.gridReceiveUserID(i, "FName") & "|" & f.gridReceiveUserID(i, "FCorp"))).ToArray()
                                     f.Close()
                                 End Sub),
              OnForm(Of frmSelUserID)(Sub(d)
                                          ' The string indexer finds a child node by its key, so
                                          ' this selects the group keyed "2".
                                          d.TreeView1.SelectedNode = d.TreeView1.Nodes(0).Nodes("2")
                                          Assert.Equal("zhangsan", Listed(d))
                                          Click(d, "全选")
                                          Click(d, "选定")
                                      End Sub),
              OnForm(Of frmSelUserID)(Sub(d)
                                          d.TreeView1.SelectedNode = d.TreeView1.Nodes(0)
                                          Click(d, "全选")
                                          Click(d, "选定")
                                      End Sub))
        ' zhangsan appears once although both picks include him: the second pick skips users
        ' already listed. wangwu is expected with an empty third field.
        Assert.Equal({"zhangsan|张三|张三", "lisi|李四|李四", "wangwu|王五|", "zhaoliu|赵六|赵六"}, users)
    End Sub

    <Fact>
    Public Sub OrganisationTree_LoadsThisCorpsSubgroupsWhenFirstExpanded()
        NewHost()
        Dim d As frmSelUserID = Opened()
        Dim sales As TreeNode = d.TreeView1.Nodes(0).Nodes("2")
        Assert.Equal({"销售部", "财务部"}, d.TreeView1.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        ' Before expansion, the node holds one child with an empty Name. Expanding replaces it
        ' with the real subgroups.
        Assert.Equal("", sales.FirstNode.Name)
        sales.Expand()
        Assert.Equal({"华东销售组", "华南销售组"}, sales.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        sales.Collapse()
        ' A second expand must not load the subgroups again, so the count stays at two.
        sales.Expand()
        Assert.Equal(2, sales.Nodes.Count)
        d.Close()
    End Sub

    <Fact>
    Public Sub BoundTree_FiltersByClassGroupItemAndUnbound()
        Dim cnn As EasyDBConnection = NewHost()
        Dim d As frmSelUserID = Opened()
        Dim tree As TreeView = d.BasicTreeView1
        Dim employees As TreeNode = tree.Nodes(0).Nodes("C1")
        Assert.Equal({"职员", "未绑定的"}, tree.Nodes(0).Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
        Dim shown As New List(Of String)
        For Each node As TreeNode In {employees, employees.Nodes("I100"), employees.Nodes("I100").Nodes("I101"), employees.Nodes("I100").Nodes("I1002"), employees.Nodes("I102"), tree.Nodes(0).Nodes("UnBound"), tree.Nodes(0)}
            tree.SelectedNode = node
            shown.Add(Listed(d))
        Next
        ' I102 lists no one and UnBound lists only wangwu. The root lists all four users, sorted
        ' by ID.
        Assert.Equal({"lisi,zhangsan,zhaoliu", "lisi,zhangsan,zhaoliu", "zhangsan,zhaoliu", "lisi", "", "wangwu", "lisi,wangwu,zhangsan,zhaoliu"}, shown)
        d.Close()
        ' With no user bound to a class, the reopened form is expected to show a single tab.
        cnn.Execute("Update t_weixin Set FBoundClass=''")
        d = Opened()
        Assert.Equal(1, d.C1DockingTab1.TabCount)
        d.Close()
    End Sub

    <Fact>
    Public Sub Toolbar_FiltersLocatesAndKeepsTheGridSetting()
        NewHost()
        ' The stub's EasyUser keeps the grid setting in this file under ApplicationData. Deleting
        ' it before and after the test stops a choice from another run from leaking in.
        Dim setting As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "EasyGrid", "weixin_qyusers_sel.txt")
        File.Delete(setting)
        Dim d As frmSelUserID = Opened()
        d.TreeView1.SelectedNode = d.TreeView1.Nodes(0)
        Click(d, "过滤")
        Assert.True(d.EasyGrid1.ShowFilterRow)
        d.EasyGrid1.Controls.OfType(Of TextBox).First(Function(b) b.Tag = "FName").Text = "王"
        Assert.Equal("wangwu", Listed(d))
        ' A second click on 过滤 turns the filter off, and all four users show again.
        Click(d, "过滤")
        Assert.Equal("lisi,wangwu,zhangsan,zhaoliu", Listed(d))
        Click(d, "定位")
        Dim find As Easy.Win.EasyGrid.frmPointFind = Application.OpenForms.OfType(Of Easy.Win.EasyGrid.frmPointFind).Single()
        find.Controls.OfType(Of TextBox).Single().Text = "赵"
        ' AcceptButton is the stub's find button, which searches from the row after the current
        ' one and wraps around. The grid order is lisi, wangwu, zhangsan, zhaoliu, and only
        ' zhaoliu's row holds 赵, so the search lands on row 3 from any start.
        find.AcceptButton.PerformClick()
        Assert.Equal(3, d.EasyGrid1.CurrentRow.Index)
        find.Close()
        Drive(Function() Click(d, "表格设置"),
              OnForm(Of Form)(Sub(g)
                                  ' Unchecking item 2 hides the third column. On OK, the stub
                                  ' writes each column's name and state to the setting file.
                                  g.Controls.OfType(Of CheckedListBox).Single().SetItemChecked(2, False)
                                  g.AcceptButton.PerformClick()
                              End Sub))
        d.Close()
        d = Opened()
        ' The new form reads the saved choice back, so the hidden FMobile column shows that the
        ' setting outlived the first instance.
        Assert.False(d.EasyGrid1.Columns("FMobile").Visible)
        Assert.True(d.EasyGrid1.Columns("FName").Visible)
        d.Close()
        File.Delete(setting)
    End Sub
End Class
