<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelUserID
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelUserID))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab
        Me.C1DockingTabPage1 = New C1.Win.C1Command.C1DockingTabPage
        Me.TreeView1 = New System.Windows.Forms.TreeView
        Me.C1DockingTabPage2 = New C1.Win.C1Command.C1DockingTabPage
        Me.BasicTreeView1 = New Easy.Win.EasyBase.BasicTreeView
        Me.EasyGrid1 = New Easy.Win.EasyGrid.EasyGrid
        Me.C1CommandDock1 = New C1.Win.C1Command.C1CommandDock
        Me.C1ToolBar1 = New C1.Win.C1Command.C1ToolBar
        Me.C1CommandHolder1 = New C1.Win.C1Command.C1CommandHolder
        Me.cmdFilter = New C1.Win.C1Command.C1Command
        Me.cmdLocate = New C1.Win.C1Command.C1Command
        Me.cmdSelAll = New C1.Win.C1Command.C1Command
        Me.cmdSelReturn = New C1.Win.C1Command.C1Command
        Me.cmdClose = New C1.Win.C1Command.C1Command
        Me.cmdGridSet = New C1.Win.C1Command.C1Command
        Me.C1ContextMenu1 = New C1.Win.C1Command.C1ContextMenu
        Me.C1CommandLink7 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink8 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink9 = New C1.Win.C1Command.C1CommandLink
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.C1CommandLink1 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink2 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink6 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink3 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink4 = New C1.Win.C1Command.C1CommandLink
        Me.C1CommandLink5 = New C1.Win.C1Command.C1CommandLink
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.C1DockingTabPage1.SuspendLayout()
        Me.C1DockingTabPage2.SuspendLayout()
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1CommandDock1.SuspendLayout()
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 32)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.C1DockingTab1)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.EasyGrid1)
        Me.SplitContainer1.Size = New System.Drawing.Size(928, 514)
        Me.SplitContainer1.SplitterDistance = 236
        Me.SplitContainer1.TabIndex = 2
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage1)
        Me.C1DockingTab1.Controls.Add(Me.C1DockingTabPage2)
        Me.C1DockingTab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.C1DockingTab1.Location = New System.Drawing.Point(0, 0)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.Size = New System.Drawing.Size(236, 514)
        Me.C1DockingTab1.TabIndex = 1
        Me.C1DockingTab1.TabsSpacing = 0
        '
        'C1DockingTabPage1
        '
        Me.C1DockingTabPage1.Controls.Add(Me.TreeView1)
        Me.C1DockingTabPage1.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage1.Name = "C1DockingTabPage1"
        Me.C1DockingTabPage1.Size = New System.Drawing.Size(234, 488)
        Me.C1DockingTabPage1.TabIndex = 0
        Me.C1DockingTabPage1.Text = "微信组织架构"
        '
        'TreeView1
        '
        Me.TreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeView1.Location = New System.Drawing.Point(0, 0)
        Me.TreeView1.Name = "TreeView1"
        Me.TreeView1.Size = New System.Drawing.Size(234, 488)
        Me.TreeView1.TabIndex = 0
        '
        'C1DockingTabPage2
        '
        Me.C1DockingTabPage2.Controls.Add(Me.BasicTreeView1)
        Me.C1DockingTabPage2.Location = New System.Drawing.Point(1, 25)
        Me.C1DockingTabPage2.Name = "C1DockingTabPage2"
        Me.C1DockingTabPage2.Size = New System.Drawing.Size(234, 488)
        Me.C1DockingTabPage2.TabIndex = 1
        Me.C1DockingTabPage2.TabVisible = False
        Me.C1DockingTabPage2.Text = "绑定基础资料"
        '
        'BasicTreeView1
        '
        Me.BasicTreeView1.AttachFilter = Nothing
        Me.BasicTreeView1.AutoSetChecked = True
        Me.BasicTreeView1.BasicTableName = "t_item"
        Me.BasicTreeView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BasicTreeView1.HideSelection = False
        Me.BasicTreeView1.ImageIndex = 0
        Me.BasicTreeView1.Location = New System.Drawing.Point(0, 0)
        Me.BasicTreeView1.Name = "BasicTreeView1"
        Me.BasicTreeView1.OrderByFields = Nothing
        Me.BasicTreeView1.SelectedImageIndex = 0
        Me.BasicTreeView1.SelectedItemID = 0
        Me.BasicTreeView1.Size = New System.Drawing.Size(234, 488)
        Me.BasicTreeView1.TabIndex = 1
        '
        'EasyGrid1
        '
        Me.EasyGrid1.ColumnInfo = resources.GetString("EasyGrid1.ColumnInfo")
        Me.EasyGrid1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EasyGrid1.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.EasyGrid1.FootStyleInfo = resources.GetString("EasyGrid1.FootStyleInfo")
        Me.EasyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.EasyGrid1.Modification = Easy.Win.EasyGrid.EasyGrid.ModificationEnum.UpdateAll
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 32
        Me.EasyGrid1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.EasyGrid1.ShowRowNumber = True
        Me.EasyGrid1.Size = New System.Drawing.Size(688, 514)
        Me.EasyGrid1.SourceString = resources.GetString("EasyGrid1.SourceString")
        Me.EasyGrid1.StyleInfo = resources.GetString("EasyGrid1.StyleInfo")
        Me.EasyGrid1.TabIndex = 1
        Me.EasyGrid1.UpdateTableName = "t_weixin_qyusers"
        '
        'C1CommandDock1
        '
        Me.C1CommandDock1.Controls.Add(Me.C1ToolBar1)
        Me.C1CommandDock1.Id = 1
        Me.C1CommandDock1.Location = New System.Drawing.Point(0, 0)
        Me.C1CommandDock1.Name = "C1CommandDock1"
        Me.C1CommandDock1.Size = New System.Drawing.Size(928, 32)
        '
        'C1ToolBar1
        '
        Me.C1ToolBar1.ButtonLookHorz = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.ButtonLookVert = C1.Win.C1Command.ButtonLookFlags.TextAndImage
        Me.C1ToolBar1.CommandHolder = Me.C1CommandHolder1
        Me.C1ToolBar1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink1, Me.C1CommandLink2, Me.C1CommandLink6, Me.C1CommandLink3, Me.C1CommandLink4, Me.C1CommandLink5})
        Me.C1ToolBar1.Location = New System.Drawing.Point(4, 0)
        Me.C1ToolBar1.Name = "C1ToolBar1"
        Me.C1ToolBar1.Size = New System.Drawing.Size(392, 24)
        Me.C1ToolBar1.Text = "C1ToolBar1"
        '
        'C1CommandHolder1
        '
        Me.C1CommandHolder1.Commands.Add(Me.cmdFilter)
        Me.C1CommandHolder1.Commands.Add(Me.cmdLocate)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSelAll)
        Me.C1CommandHolder1.Commands.Add(Me.cmdSelReturn)
        Me.C1CommandHolder1.Commands.Add(Me.cmdClose)
        Me.C1CommandHolder1.Commands.Add(Me.cmdGridSet)
        Me.C1CommandHolder1.Commands.Add(Me.C1ContextMenu1)
        Me.C1CommandHolder1.ImageList = Me.ImageList1
        Me.C1CommandHolder1.Owner = Me
        '
        'cmdFilter
        '
        Me.cmdFilter.ImageIndex = 0
        Me.cmdFilter.Name = "cmdFilter"
        Me.cmdFilter.Text = "过滤"
        '
        'cmdLocate
        '
        Me.cmdLocate.ImageIndex = 1
        Me.cmdLocate.Name = "cmdLocate"
        Me.cmdLocate.Text = "定位"
        '
        'cmdSelAll
        '
        Me.cmdSelAll.ImageIndex = 3
        Me.cmdSelAll.Name = "cmdSelAll"
        Me.cmdSelAll.Text = "全选"
        '
        'cmdSelReturn
        '
        Me.cmdSelReturn.ImageIndex = 4
        Me.cmdSelReturn.Name = "cmdSelReturn"
        Me.cmdSelReturn.Text = "选定"
        '
        'cmdClose
        '
        Me.cmdClose.ImageIndex = 5
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Text = "关闭"
        '
        'cmdGridSet
        '
        Me.cmdGridSet.ImageIndex = 2
        Me.cmdGridSet.Name = "cmdGridSet"
        Me.cmdGridSet.Text = "表格设置"
        '
        'C1ContextMenu1
        '
        Me.C1ContextMenu1.CommandLinks.AddRange(New C1.Win.C1Command.C1CommandLink() {Me.C1CommandLink7, Me.C1CommandLink8, Me.C1CommandLink9})
        Me.C1ContextMenu1.Name = "C1ContextMenu1"
        '
        'C1CommandLink7
        '
        Me.C1CommandLink7.Command = Me.cmdLocate
        '
        'C1CommandLink8
        '
        Me.C1CommandLink8.Command = Me.cmdSelAll
        Me.C1CommandLink8.Delimiter = True
        Me.C1CommandLink8.SortOrder = 1
        '
        'C1CommandLink9
        '
        Me.C1CommandLink9.Command = Me.cmdSelReturn
        Me.C1CommandLink9.SortOrder = 2
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "FilterRow.ico")
        Me.ImageList1.Images.SetKeyName(1, "POINT05.ICO")
        Me.ImageList1.Images.SetKeyName(2, "Form.ico")
        Me.ImageList1.Images.SetKeyName(3, "SelectAll.ico")
        Me.ImageList1.Images.SetKeyName(4, "Select.ico")
        Me.ImageList1.Images.SetKeyName(5, "CLOSE.ICO")
        '
        'C1CommandLink1
        '
        Me.C1CommandLink1.Command = Me.cmdFilter
        '
        'C1CommandLink2
        '
        Me.C1CommandLink2.Command = Me.cmdLocate
        Me.C1CommandLink2.SortOrder = 1
        '
        'C1CommandLink6
        '
        Me.C1CommandLink6.Command = Me.cmdGridSet
        Me.C1CommandLink6.Delimiter = True
        Me.C1CommandLink6.SortOrder = 2
        '
        'C1CommandLink3
        '
        Me.C1CommandLink3.Command = Me.cmdSelAll
        Me.C1CommandLink3.Delimiter = True
        Me.C1CommandLink3.SortOrder = 3
        '
        'C1CommandLink4
        '
        Me.C1CommandLink4.Command = Me.cmdSelReturn
        Me.C1CommandLink4.SortOrder = 4
        '
        'C1CommandLink5
        '
        Me.C1CommandLink5.Command = Me.cmdClose
        Me.C1CommandLink5.Delimiter = True
        Me.C1CommandLink5.SortOrder = 5
        '
        'frmSelUserID
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(928, 546)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.C1CommandDock1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSelUserID"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择用户"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.C1DockingTabPage1.ResumeLayout(False)
        Me.C1DockingTabPage2.ResumeLayout(False)
        CType(Me.C1CommandDock1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1CommandDock1.ResumeLayout(False)
        CType(Me.C1CommandHolder1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents TreeView1 As System.Windows.Forms.TreeView
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid.EasyGrid
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents C1DockingTabPage1 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1DockingTabPage2 As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents C1CommandDock1 As C1.Win.C1Command.C1CommandDock
    Friend WithEvents BasicTreeView1 As Easy.Win.EasyBase.BasicTreeView
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents C1CommandLink1 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdFilter As C1.Win.C1Command.C1Command
    Friend WithEvents cmdLocate As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdSelReturn As C1.Win.C1Command.C1Command
    Friend WithEvents cmdClose As C1.Win.C1Command.C1Command
    Friend WithEvents C1CommandLink2 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink3 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink4 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink5 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Private WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents C1CommandLink6 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1ContextMenu1 As C1.Win.C1Command.C1ContextMenu
    Friend WithEvents C1CommandLink7 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink8 As C1.Win.C1Command.C1CommandLink
    Friend WithEvents C1CommandLink9 As C1.Win.C1Command.C1CommandLink
End Class
