<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelGroup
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.EasyGrid1 = New Easy.Win.EasyGrid.EasyGrid
        Me.btnSelReturn = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'EasyGrid1
        '
        Me.EasyGrid1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.EasyGrid1.ColumnInfo = "Columns:1{Name:""FGroupID"";Caption:""部门组ID"";Width:100;}" & Global.Microsoft.VisualBasic.ChrW(9) & "2{Name:""FGroupName"";Caption:""部门组名称"";Width:260;}"
        Me.EasyGrid1.Location = New System.Drawing.Point(0, 0)
        Me.EasyGrid1.Name = "EasyGrid1"
        Me.EasyGrid1.RowNumberWidth = 32
        Me.EasyGrid1.SelectionMode = C1.Win.C1FlexGrid.SelectionModeEnum.ListBox
        Me.EasyGrid1.ShowRowNumber = True
        Me.EasyGrid1.Size = New System.Drawing.Size(424, 330)
        Me.EasyGrid1.SourceString = "Select FGroupID,FGroupName from t_weixin_usergroup Where FAppID='@' Order By FIndex"
        Me.EasyGrid1.TabIndex = 0
        Me.EasyGrid1.UpdateTableName = "t_weixin_usergroup"
        '
        'btnSelReturn
        '
        Me.btnSelReturn.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnSelReturn.Location = New System.Drawing.Point(130, 338)
        Me.btnSelReturn.Name = "btnSelReturn"
        Me.btnSelReturn.Size = New System.Drawing.Size(75, 23)
        Me.btnSelReturn.TabIndex = 1
        Me.btnSelReturn.Text = "选定(&S)"
        Me.btnSelReturn.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(220, 338)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 23)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "关闭(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'frmSelGroup
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(424, 370)
        Me.Controls.Add(Me.EasyGrid1)
        Me.Controls.Add(Me.btnSelReturn)
        Me.Controls.Add(Me.btnClose)
        Me.Name = "frmSelGroup"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "选择部门组"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid.EasyGrid
    Friend WithEvents btnSelReturn As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
