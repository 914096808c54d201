' Test helpers: a fresh sample database with the plug-in loaded as the example host loads it,
' and a driver that answers the dialogs and message boxes a job opens.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Module UI
    ' A new sample database in a temporary file, opened and handed to WeiXin by the host part.
    Public Function NewHost() As EasyDBConnection
        Dim cnn As EasyDBConnection = OpenDatabase(Path.Combine(Path.GetTempPath(), "weixin-test-" & Guid.NewGuid().ToString("N") & ".db"))
        CreateWeiXin(cnn, 12)
        Return cnn
    End Function

    ' The rows queued in t_WeiXin_New, each as "type|receiver|name|corp|content", in insert order.
    Public Function Queued(ByVal cnn As EasyDBConnection) As String()
        Return cnn.GetDataTable("Select FToWXUserType,FToWXUserID,FToName,FToCorp,FContent from t_WeiXin_New Order By rowid").Rows.Cast(Of DataRow).Select(Function(r) String.Join("|", r.ItemArray)).ToArray()
    End Function

    Public Class [Step]
        Public Match As Func(Of Form, Boolean)
        Public Act As Action(Of Form)
    End Class

    ' Makes row Row of the grid the current one.
    Public Sub MakeCurrent(ByVal Grid As DataGridView, ByVal Row As Integer)
        Grid.CurrentCell = Grid.Rows(Row).Cells(0)
    End Sub

    ' A step for the next form of type T to appear.
    Public Function OnForm(Of T As Form)(ByVal Act As Action(Of T)) As [Step]
        Return New [Step] With {.Match = Function(f) TypeOf f Is T, .Act = Sub(f) Act(CType(f, T))}
    End Function

    ' A step for the next message box: records its text in Said and answers it.
    Public Function OnMessage(ByVal Answer As DialogResult, ByVal Said As List(Of String)) As [Step]
        Return New [Step] With {.Match = Function(f) f.GetType().Name = "MessageBoxForm", .Act = Sub(f)
                                                                                                     Said?.Add(CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f)))
                                                                                                     f.DialogResult = Answer
                                                                                                 End Sub}
    End Function

    ' Runs Job while each step, in order, acts on the form it waits for once that form is the
    ' newest one shown; fails if a step is never reached. Each step has a timer of its own, since
    ' a timer does not tick again while its own handler waits in a dialog.
    Public Sub Drive(ByVal Job As Action, ByVal ParamArray Steps() As [Step])
        Dim turn As Integer = 0
        Dim deadline As DateTime = Now.AddSeconds(30)
        Dim failure As Exception = Nothing
        Dim timers As New List(Of Timer)
        For i As Integer = 0 To Steps.Length - 1
            Dim index As Integer = i
            Dim timer As New Timer With {.Interval = 50}
            AddHandler timer.Tick, Sub()
                                       Dim top As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Visible)
                                       If top Is Nothing OrElse turn <> index Then Return
                                       If Steps(index).Match(top) Then
                                           turn += 1
                                           Try
                                               Steps(index).Act(top)
                                           Catch ex As Exception
                                               failure = If(failure, ex)
                                               top.Close()
                                           End Try
                                       ElseIf Now > deadline AndAlso top.Modal Then
                                           top.DialogResult = DialogResult.Cancel
                                       End If
                                   End Sub
            timers.Add(timer)
            timer.Start()
        Next
        Try
            Job()
        Finally
            timers.ForEach(Sub(t) t.Dispose())
        End Try
        If failure IsNot Nothing Then Throw New Exception("a step failed", failure)
        Assert.Equal(Steps.Length, turn)
    End Sub
End Module
