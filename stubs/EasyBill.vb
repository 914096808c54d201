' Stand-in for the host's document (bill) framework (Easy.Win.EasyBill): the one shared event
' handler the host raises document events on, and the open document (DataWindow).
Namespace Easy.Win.EasyBill
    Public Class EasyBill
        Private Shared ReadOnly Handler As New EventHandler

        ' The one handler shared by every EasyBill.
        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return Handler
            End Get
        End Property
    End Class

    Public Class EventHandler
        Public Class AfterSaveEventArgs
            Inherits EventArgs
            Public Property TemplateID As String
            Public Property BillID As Integer
            Public Property DataWindow As DataWindow
        End Class

        Public Class CheckEventArgs
            Inherits AfterSaveEventArgs
            Public Property Level As Integer
        End Class

        Public Class CommandClickEventArgs
            Inherits AfterSaveEventArgs
            Public Property CommandName As String
        End Class

        Public Event AfterSave(ByVal sender As Object, ByVal e As AfterSaveEventArgs)
        Public Event AfterCheck(ByVal sender As Object, ByVal e As CheckEventArgs)
        Public Event AfterUnCheck(ByVal sender As Object, ByVal e As CheckEventArgs)
        Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)

        ' The host raises these after it has saved, checked (or returned), unchecked a document,
        ' or after a command of the document was clicked.
        Public Sub RaiseAfterSave(ByVal e As AfterSaveEventArgs)
            RaiseEvent AfterSave(e.DataWindow, e)
        End Sub

        Public Sub RaiseAfterCheck(ByVal e As CheckEventArgs)
            RaiseEvent AfterCheck(e.DataWindow, e)
        End Sub

        Public Sub RaiseAfterUnCheck(ByVal e As CheckEventArgs)
            RaiseEvent AfterUnCheck(e.DataWindow, e)
        End Sub

        Public Sub RaiseCommandClick(ByVal e As CommandClickEventArgs)
            RaiseEvent CommandClick(e.DataWindow, e)
        End Sub
    End Class

    ' The open document: header fields as editors, detail grids by name.
    Public Class DataWindow
        Public Class ItemEditor
            Public Property Value As Object
        End Class

        Public Property UpdateTableName As String
        Public Property CurBillID As Integer
        Public ReadOnly Property Editors As New Dictionary(Of String, ItemEditor)(StringComparer.OrdinalIgnoreCase)
        Public ReadOnly Property Grids As New Dictionary(Of String, Easy.Win.EasyGrid.EasyGrid)(StringComparer.OrdinalIgnoreCase)

        ' The editor of header field Name; Nothing for an unknown name.
        Public Function BaseItemEditor(ByVal Name As String) As ItemEditor
            Return If(Editors.ContainsKey(Name), Editors(Name), Nothing)
        End Function

        Public Function Grid(ByVal Name As String) As Easy.Win.EasyGrid.EasyGrid
            Return If(Grids.ContainsKey(Name), Grids(Name), Nothing)
        End Function

        Public Function ItemValue(ByVal Name As String) As Object
            Return BaseItemEditor(Name)?.Value
        End Function
    End Class
End Namespace
