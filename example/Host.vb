' The host's part: opens the database, creates WeiXin, opens documents and raises their events.
Public Module Host
    Public Const TemplateID As String = "SO"

    ' Opens the SQLite database file, first creating it from the schema files and the sample data
    ' when it is missing, and makes it the host's session connection.
    Public Function OpenDatabase(ByVal FileName As String) As EasyDBConnection
        Dim isNew As Boolean = Not File.Exists(FileName)
        Dim cnn As New EasyDBConnection(FileName)
        If isNew Then
            For Each script As String In {"schema.sql", "host.sql", "sample.sql"}
                cnn.Execute(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, script)))
            Next
        End If
        EasyDBConnection.Current = cnn
        Return cnn
    End Function

    ' The plug-in as the host loads it: its connection and the logged-in user.
    Public Function CreateWeiXin(ByVal cnn As EasyDBConnection, ByVal UserID As Integer) As Easy.Win.QyWeiXin.WeiXin
        Dim wx As New Easy.Win.QyWeiXin.WeiXin
        wx.Connection = cnn
        wx.UserID = UserID
        Return wx
    End Function

    ' Opens a sales order: its header fields as editors and its lines as the grid "Entry".
    Public Function OpenBill(ByVal cnn As EasyDBConnection, ByVal BillID As Integer) As Bill.DataWindow
        Dim dw As New Bill.DataWindow With {.UpdateTableName = "t_SaleOrder", .CurBillID = BillID}
        Dim head As DataTable = cnn.GetDataTable("Select * from t_SaleOrder Where FBillID=@p0", BillID)
        For Each c As DataColumn In head.Columns
            dw.Editors(c.ColumnName) = New Bill.DataWindow.ItemEditor With {.Value = head.Rows(0)(c)}
        Next
        Dim lines As New Easy.Win.EasyGrid.EasyGrid With {.Connection = cnn, .SourceString = "Select FEntryID,FItemName,FQty,FPrice from t_SaleOrderEntry Where FBillID='@' Order By FEntryID"}
        lines.Retrieve(BillID)
        dw.Grids("Entry") = lines
        Return dw
    End Function

    ' Does what the host does to a document, then raises the event: save, check (flag set),
    ' return (flag cleared), uncheck (flag cleared) or a command click.
    Public Sub BillAction(ByVal cnn As EasyDBConnection, ByVal Action As String, ByVal BillID As Integer, ByVal Arg As String)
        Dim handler As Bill.EventHandler = New Bill.EasyBill().EventHandler
        Dim dw As Bill.DataWindow = OpenBill(cnn, BillID)
        Select Case Action
            Case "save"
                handler.RaiseAfterSave(New Bill.EventHandler.AfterSaveEventArgs With {.TemplateID = TemplateID, .BillID = BillID, .DataWindow = dw})
            Case "check", "return", "uncheck"
                Dim level As Integer = CInt(Arg)
                cnn.Execute("Update t_SaleOrder Set FCheck" & level & "=@p0 Where FBillID=@p1", If(Action = "check", 1, 0), BillID)
                Dim e As New Bill.EventHandler.CheckEventArgs With {.TemplateID = TemplateID, .BillID = BillID, .DataWindow = dw, .Level = level}
                If Action = "uncheck" Then handler.RaiseAfterUnCheck(e) Else handler.RaiseAfterCheck(e)
            Case "command"
                handler.RaiseCommandClick(New Bill.EventHandler.CommandClickEventArgs With {.TemplateID = TemplateID, .BillID = BillID, .DataWindow = dw, .CommandName = Arg})
            Case Else
                Throw New ArgumentException("unknown document action: " & Action)
        End Select
    End Sub

    ' Raises a workflow event for a sales order: pass or return from FromID, or submit to ToID at
    ' examination step ExamineStep. User IDs are written like "U12".
    Public Sub OAAction(ByVal cnn As EasyDBConnection, ByVal Action As String, ByVal BillID As Integer, ByVal FromID As String, ByVal ToID As String, Optional ByVal ExamineStep As String = "")
        Dim handler As OA.EventHandler = New OA.EasyOA().EventHandler
        Dim dw As Bill.DataWindow = OpenBill(cnn, BillID)
        Select Case Action
            Case "pass"
                handler.RaiseAfterExaminePass(New OA.EventHandler.ExaminePassEventArgs With {.QueryID = TemplateID, .QueryType = 1, .FromID = FromID, .ToID = ToID, .DataForm = dw})
            Case "return"
                handler.RaiseAfterExamineReturn(New OA.EventHandler.ExamineReturnEventArgs With {.QueryID = TemplateID, .QueryType = 1, .FromID = FromID, .ToID = ToID, .DataForm = dw})
            Case "submit"
                handler.RaiseAfterExamineSubmit(New OA.EventHandler.ExamineSubmitEventArgs With {.QueryID = TemplateID, .QueryType = 1, .FromID = FromID, .ToID = ToID, .ToExamineStep = ExamineStep, .DataForm = dw})
            Case Else
                Throw New ArgumentException("unknown workflow action: " & Action)
        End Select
    End Sub
End Module
