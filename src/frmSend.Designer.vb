<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSend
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
    '它可以使用 Windows 窗体设计器修改。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSend))
        Me.C1DockingTab1 = New C1.Win.C1Command.C1DockingTab
        Me.tbText = New C1.Win.C1Command.C1DockingTabPage
        Me.txtRespMsg = New System.Windows.Forms.TextBox
        Me.rdoToObjType = New Easy.Win.Input.EasyRadioButton
        Me.Label2 = New System.Windows.Forms.Label
        Me.pnlReceiveGroup = New System.Windows.Forms.Panel
        Me.btnAddGroup = New System.Windows.Forms.Button
        Me.btnRemoveGroup = New System.Windows.Forms.Button
        Me.gridReceiveGroup = New Easy.Win.EasyGrid.EasyGrid
        Me.pnlReceiverOpenID = New System.Windows.Forms.Panel
        Me.gridReceiveUserID = New Easy.Win.EasyGrid.EasyGrid
        Me.btnClear = New System.Windows.Forms.Button
        Me.btnRemove = New System.Windows.Forms.Button
        Me.btnImportFromExcel = New System.Windows.Forms.Button
        Me.btnAdd = New System.Windows.Forms.Button
        Me.btnSend = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.cmbAppID = New Easy.Win.Input.ComboBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.cmbAgent = New Easy.Win.Input.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.C1DockingTab1.SuspendLayout()
        Me.tbText.SuspendLayout()
        Me.pnlReceiveGroup.SuspendLayout()
        Me.pnlReceiverOpenID.SuspendLayout()
        Me.SuspendLayout()
        '
        'C1DockingTab1
        '
        Me.C1DockingTab1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.C1DockingTab1.Controls.Add(Me.tbText)
        Me.C1DockingTab1.Location = New System.Drawing.Point(101, 274)
        Me.C1DockingTab1.Name = "C1DockingTab1"
        Me.C1DockingTab1.SelectedIndex = 6
        Me.C1DockingTab1.Size = New System.Drawing.Size(518, 284)
        Me.C1DockingTab1.TabIndex = 73
        Me.C1DockingTab1.TabsSpacing = 0
        '
        'tbText
        '
        Me.tbText.Controls.Add(Me.txtRespMsg)
        Me.tbText.Location = New System.Drawing.Point(1, 25)
        Me.tbText.Name = "tbText"
        Me.tbText.Size = New System.Drawing.Size(516, 258)
        Me.tbText.TabIndex = 0
        Me.tbText.Text = "文字"
        '
        'txtRespMsg
        '
        Me.txtRespMsg.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtRespMsg.Location = New System.Drawing.Point(0, 3)
        Me.txtRespMsg.Multiline = True
        Me.txtRespMsg.Name = "txtRespMsg"
        Me.txtRespMsg.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtRespMsg.Size = New System.Drawing.Size(513, 255)
        Me.txtRespMsg.TabIndex = 1
        '
        'rdoToObjType
        '
        Me.rdoToObjType.DB_AutoPostBack = False
        Me.rdoToObjType.DesignMode = False
        Me.rdoToObjType.LabelText = "Label"
        Me.rdoToObjType.Location = New System.Drawing.Point(101, 38)
        Me.rdoToObjType.Name = "rdoToObjType"
        Me.rdoToObjType.OriginalValue = 0.0R
        Me.rdoToObjType.RadioButtonInfo = "Name:;Text:用户;Value:0" & Global.Microsoft.VisualBasic.ChrW(9) & "Name:;Text:部门组;Value:1"
        Me.rdoToObjType.Size = New System.Drawing.Size(438, 21)
        Me.rdoToObjType.TabIndex = 7
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(19, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "接收对象:"
        '
        'pnlReceiveGroup
        '
        Me.pnlReceiveGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlReceiveGroup.Controls.Add(Me.btnAddGroup)
        Me.pnlReceiveGroup.Controls.Add(Me.btnRemoveGroup)
        Me.pnlReceiveGroup.Controls.Add(Me.gridReceiveGroup)
        Me.pnlReceiveGroup.Location = New System.Drawing.Point(101, 65)
        Me.pnlReceiveGroup.Name = "pnlReceiveGroup"
        Me.pnlReceiveGroup.Size = New System.Drawing.Size(607, 201)
        Me.pnlReceiveGroup.TabIndex = 75
        Me.pnlReceiveGroup.Visible = False
        '
        'btnAddGroup
        '
        Me.btnAddGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAddGroup.Location = New System.Drawing.Point(524, 0)
        Me.btnAddGroup.Name = "btnAddGroup"
        Me.btnAddGroup.Size = New System.Drawing.Size(80, 23)
        Me.btnAddGroup.TabIndex = 35
        Me.btnAddGroup.Text = "添加(&A)"
        Me.btnAddGroup.UseVisualStyleBackColor = True
        '
        'btnRemoveGroup
        '
        Me.btnRemoveGroup.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemoveGroup.Location = New System.Drawing.Point(524, 29)
        Me.btnRemoveGroup.Name = "btnRemoveGroup"
        Me.btnRemoveGroup.Size = New System.Drawing.Size(80, 23)
        Me.btnRemoveGroup.TabIndex = 36
        Me.btnRemoveGroup.Text = "移除(&D)"
        Me.btnRemoveGroup.UseVisualStyleBackColor = True
        '
        'gridReceiveGroup
        '
        Me.gridReceiveGroup.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.gridReceiveGroup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gridReceiveGroup.ColumnInfo = resources.GetString("gridReceiveGroup.ColumnInfo")
        Me.gridReceiveGroup.DataOrderColumn = ""
        Me.gridReceiveGroup.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gridReceiveGroup.FootStyleInfo = resources.GetString("gridReceiveGroup.FootStyleInfo")
        Me.gridReceiveGroup.Location = New System.Drawing.Point(0, 0)
        Me.gridReceiveGroup.Name = "gridReceiveGroup"
        Me.gridReceiveGroup.RowNumberWidth = 32
        Me.gridReceiveGroup.ShowRowNumber = True
        Me.gridReceiveGroup.Size = New System.Drawing.Size(518, 201)
        Me.gridReceiveGroup.SourceString = "Select a.FWXUserID as FGroupID,g.FGroupName from t_weixin_ToObjs a left outer jo" & _
            "in t_weixin_usergroup g on a.FWXUserID=g.FGroupID Where a.FType=1 And a.FAppID='" & _
            "@' And a.FSchemeID='@' Order By a.FIndex"
        Me.gridReceiveGroup.StyleInfo = resources.GetString("gridReceiveGroup.StyleInfo")
        Me.gridReceiveGroup.TabIndex = 40
        Me.gridReceiveGroup.UpdateTableName = ""
        '
        'pnlReceiverOpenID
        '
        Me.pnlReceiverOpenID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pnlReceiverOpenID.Controls.Add(Me.gridReceiveUserID)
        Me.pnlReceiverOpenID.Controls.Add(Me.btnClear)
        Me.pnlReceiverOpenID.Controls.Add(Me.btnRemove)
        Me.pnlReceiverOpenID.Controls.Add(Me.btnImportFromExcel)
        Me.pnlReceiverOpenID.Controls.Add(Me.btnAdd)
        Me.pnlReceiverOpenID.Location = New System.Drawing.Point(101, 65)
        Me.pnlReceiverOpenID.Name = "pnlReceiverOpenID"
        Me.pnlReceiverOpenID.Size = New System.Drawing.Size(607, 201)
        Me.pnlReceiverOpenID.TabIndex = 71
        '
        'gridReceiveUserID
        '
        Me.gridReceiveUserID.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.Rows
        Me.gridReceiveUserID.AllowEditing = True
        Me.gridReceiveUserID.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.gridReceiveUserID.ColumnInfo = resources.GetString("gridReceiveUserID.ColumnInfo")
        Me.gridReceiveUserID.DataOrderColumn = ""
        Me.gridReceiveUserID.FooterFont = New System.Drawing.Font("宋体", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(134, Byte))
        Me.gridReceiveUserID.FootStyleInfo = resources.GetString("gridReceiveUserID.FootStyleInfo")
        Me.gridReceiveUserID.Location = New System.Drawing.Point(0, 0)
        Me.gridReceiveUserID.Name = "gridReceiveUserID"
        Me.gridReceiveUserID.RowNumberWidth = 32
        Me.gridReceiveUserID.ShowRowNumber = True
        Me.gridReceiveUserID.Size = New System.Drawing.Size(518, 201)
        Me.gridReceiveUserID.SourceString = "Select FWXUserID,FName,FCorp from t_weixin_ToObjs Where FType=0 And FAppID='@' " & _
            "And FSchemeID='@' Order By FIndex"
        Me.gridReceiveUserID.StyleInfo = resources.GetString("gridReceiveUserID.StyleInfo")
        Me.gridReceiveUserID.TabIndex = 39
        Me.gridReceiveUserID.UpdateTableName = "t_WeiXin_Receiver"
        '
        'btnClear
        '
        Me.btnClear.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnClear.Location = New System.Drawing.Point(524, 62)
        Me.btnClear.Name = "btnClear"
        Me.btnClear.Size = New System.Drawing.Size(80, 23)
        Me.btnClear.TabIndex = 37
        Me.btnClear.Text = "清空(&R)"
        Me.btnClear.UseVisualStyleBackColor = True
        '
        'btnRemove
        '
        Me.btnRemove.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRemove.Location = New System.Drawing.Point(524, 33)
        Me.btnRemove.Name = "btnRemove"
        Me.btnRemove.Size = New System.Drawing.Size(80, 23)
        Me.btnRemove.TabIndex = 36
        Me.btnRemove.Text = "移除(&D)"
        Me.btnRemove.UseVisualStyleBackColor = True
        '
        'btnImportFromExcel
        '
        Me.btnImportFromExcel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImportFromExcel.Location = New System.Drawing.Point(524, 91)
        Me.btnImportFromExcel.Name = "btnImportFromExcel"
        Me.btnImportFromExcel.Size = New System.Drawing.Size(80, 23)
        Me.btnImportFromExcel.TabIndex = 38
        Me.btnImportFromExcel.Text = "Excel导入"
        Me.btnImportFromExcel.UseVisualStyleBackColor = True
        '
        'btnAdd
        '
        Me.btnAdd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnAdd.Location = New System.Drawing.Point(524, 4)
        Me.btnAdd.Name = "btnAdd"
        Me.btnAdd.Size = New System.Drawing.Size(80, 23)
        Me.btnAdd.TabIndex = 35
        Me.btnAdd.Text = "添加(&A)"
        Me.btnAdd.UseVisualStyleBackColor = True
        '
        'btnSend
        '
        Me.btnSend.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnSend.Location = New System.Drawing.Point(276, 564)
        Me.btnSend.Name = "btnSend"
        Me.btnSend.Size = New System.Drawing.Size(75, 23)
        Me.btnSend.TabIndex = 76
        Me.btnSend.Text = "发送(&S)"
        Me.btnSend.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnClose.Location = New System.Drawing.Point(381, 564)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 77
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'cmbAppID
        '
        Me.cmbAppID.Connection = Nothing
        Me.cmbAppID.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAppID.FormattingEnabled = True
        Me.cmbAppID.Location = New System.Drawing.Point(101, 12)
        Me.cmbAppID.Name = "cmbAppID"
        Me.cmbAppID.Size = New System.Drawing.Size(216, 20)
        Me.cmbAppID.SourceString = Nothing
        Me.cmbAppID.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(31, 15)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 12)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "企业号:"
        '
        'cmbAgent
        '
        Me.cmbAgent.Connection = Nothing
        Me.cmbAgent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAgent.FormattingEnabled = True
        Me.cmbAgent.Location = New System.Drawing.Point(407, 12)
        Me.cmbAgent.Name = "cmbAgent"
        Me.cmbAgent.Size = New System.Drawing.Size(212, 20)
        Me.cmbAgent.SourceString = Nothing
        Me.cmbAgent.TabIndex = 3
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(325, 15)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 12)
        Me.Label5.TabIndex = 2
        Me.Label5.Text = "接收应用:"
        '
        'frmSend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(728, 599)
        Me.Controls.Add(Me.cmbAgent)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmbAppID)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSend)
        Me.Controls.Add(Me.C1DockingTab1)
        Me.Controls.Add(Me.rdoToObjType)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.pnlReceiverOpenID)
        Me.Controls.Add(Me.pnlReceiveGroup)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSend"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "信息发送"
        CType(Me.C1DockingTab1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.C1DockingTab1.ResumeLayout(False)
        Me.tbText.ResumeLayout(False)
        Me.tbText.PerformLayout()
        Me.pnlReceiveGroup.ResumeLayout(False)
        Me.pnlReceiverOpenID.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents C1DockingTab1 As C1.Win.C1Command.C1DockingTab
    Friend WithEvents tbText As C1.Win.C1Command.C1DockingTabPage
    Friend WithEvents txtRespMsg As System.Windows.Forms.TextBox
    Friend WithEvents rdoToObjType As Easy.Win.Input.EasyRadioButton
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlReceiveGroup As System.Windows.Forms.Panel
    Friend WithEvents btnAddGroup As System.Windows.Forms.Button
    Friend WithEvents btnRemoveGroup As System.Windows.Forms.Button
    Friend WithEvents gridReceiveGroup As Easy.Win.EasyGrid.EasyGrid
    Friend WithEvents pnlReceiverOpenID As System.Windows.Forms.Panel
    Friend WithEvents gridReceiveUserID As Easy.Win.EasyGrid.EasyGrid
    Friend WithEvents btnClear As System.Windows.Forms.Button
    Friend WithEvents btnRemove As System.Windows.Forms.Button
    Friend WithEvents btnImportFromExcel As System.Windows.Forms.Button
    Friend WithEvents btnAdd As System.Windows.Forms.Button
    Friend WithEvents btnSend As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents cmbAppID As Easy.Win.Input.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbAgent As Easy.Win.Input.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
End Class
