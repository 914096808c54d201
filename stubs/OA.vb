' Stand-in for the host's workflow (Easy.Win.OA): the one shared handler the host raises
' examination events on, and the refer data of an examination (host table t_OA_ReferOrg).
Imports Easy.Win.DB

Namespace Easy.Win.OA
    Public Class EasyOA
        Private Shared ReadOnly Handler As New EventHandler

        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return Handler
            End Get
        End Property

        ' The organisations an examination refers to: the codes, a double tab, then the labels,
        ' each tab-separated; "" when there are none.
        Public Function GetExamineReferToOrg(ByVal QueryType As Integer, ByVal QueryID As String, ByVal BillID As Integer) As String
            Dim dt As DataTable = EasyDBConnection.Current.GetDataTable("Select FCode,FName from t_OA_ReferOrg Where FQueryType=@p0 And FQueryID=@p1 And FBillID=@p2 Order By FIndex", QueryType, QueryID, BillID)
            If dt.Rows.Count = 0 Then Return ""
            Dim codes = From r As DataRow In dt.Rows Select CStr(r("FCode"))
            Dim names = From r As DataRow In dt.Rows Select CStr(r("FName"))
            Return Join(codes.ToArray(), vbTab) & vbTab & vbTab & Join(names.ToArray(), vbTab)
        End Function
    End Class

    Public Class EventHandler
        Public Class ExaminePassEventArgs
            Inherits EventArgs
            Public Property QueryID As String
            Public Property QueryType As Integer
            ' User IDs such as "U12".
            Public Property FromID As String
            Public Property ToID As String
            ' The open document: a DataWindow, or another form with an FID item.
            Public Property DataForm As Object
        End Class

        Public Class ExamineReturnEventArgs
            Inherits ExaminePassEventArgs
        End Class

        Public Class ExamineSubmitEventArgs
            Inherits ExaminePassEventArgs
            Public Property ToExamineStep As String
        End Class

        Public Event AfterExaminePass(ByVal sender As Object, ByVal e As ExaminePassEventArgs)
        Public Event AfterExamineReturn(ByVal sender As Object, ByVal e As ExamineReturnEventArgs)
        Public Event AfterExamineSubmit(ByVal sender As Object, ByVal e As ExamineSubmitEventArgs)

        ' The host raises these after an examination passed, was returned or was submitted.
        Public Sub RaiseAfterExaminePass(ByVal e As ExaminePassEventArgs)
            RaiseEvent AfterExaminePass(e.DataForm, e)
        End Sub

        Public Sub RaiseAfterExamineReturn(ByVal e As ExamineReturnEventArgs)
            RaiseEvent AfterExamineReturn(e.DataForm, e)
        End Sub

        Public Sub RaiseAfterExamineSubmit(ByVal e As ExamineSubmitEventArgs)
            RaiseEvent AfterExamineSubmit(e.DataForm, e)
        End Sub
    End Class
End Namespace
