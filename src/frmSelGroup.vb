''' <summary>
''' Dialog for picking rows: on load it fills its grid for the caller-set AppID through Cnn, and the
''' return button or a double-click closes it with DialogResult.OK so the caller reads the selected
''' rows.
''' </summary>
Friend Class frmSelGroup

    Friend AppID As String

    Private Sub frmSelGroup_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        EasyGrid1.Connection = Cnn
        EasyGrid1.Retrieve(AppID)
    End Sub

    Private Sub btnSelReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelReturn.Click
        ' OK tells the caller to read the selected grid rows.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub EasyGrid1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles EasyGrid1.DoubleClick
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

End Class
