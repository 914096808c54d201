' Routes notification messages for bills and OA approvals from configured scheme rows to
' recipients. Event handlers read the active rows of t_WeiXin_Scheme for the triggering template
' and moment, then expand each row's recipient, name, corp and content templates against the
' current form with SetText. SendWeiXin_Set and SendWeiXin_SetNameCorp then resolve recipients,
' names and corps, running them as queries when they start with "select ". SendWeiXin splits
' recipients and calls the public send methods. Those methods either queue a row in t_WeiXin_New
' or send at once through Easy.QyWeiXin.Util, according to FSenderAgent in t_weixin. All database
' work goes through the shared Cnn, so it must be set before any event can fire.
Imports Easy.QyWeiXin
Module ModWeiXin
    ''' <summary>
    ''' Shared connection used by every lookup, queue insert and scheme query in this module, and
    ''' handed to each Util before a direct send.
    ''' </summary>
    Public Cnn As EasyDBConnection
    ''' <summary>
    ''' Passed to Util.BuildSendMsg whenever a message is built for direct sending.
    ''' </summary>
    Public UserID As Integer
    Public EasyUser As New EasyUser.EasyUser
    Public EasyWhere As New EasyWhere.EasyWhere
    Public EasyFc As New EasyFC
    Public EasyBill As New EasyBill.EasyBill
    Public EasyBase As New EasyBase.EasyBase
    Public EasyOA As New OA.EasyOA
    ''' <summary>
    ''' Rewritten by every send method from t_weixin just before it branches, so it only ever holds
    ''' the mode of the last app looked up.
    ''' </summary>
    Private SenderAgent As String
    ''' <summary>
    ''' Sends one text message to a single user. It queues the message when the app's sender agent
    ''' is "service" and otherwise sends it through the messaging library at once.
    ''' </summary>
    Private Sub SendMsgText(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal Msg As String)
        ' Reads the FType=1 row for this app. Only the exact value "service" selects queueing; any
        ' other value, including an empty result, falls through to a direct send.
        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & EasyFC.SQLEncode(AppID) & "'")
        If SenderAgent = "service" Then
            ' Queues only when no identical row (same app, agent, user and prefixed content) is
            ' already waiting, so repeated calls with the same text add one row, not several.
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & EasyFC.SQLEncode(AppID) & "' And FAgentID=" & AgentID & " And FToWXUserType=0 And FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='text:text:" & EasyFC.SQLEncode(Msg) & "'") = 0 Then
                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FContent,FSchemeID,FSrcModule,FCreateTime)Values(newid(),'" & EasyFC.SQLEncode(AppID) & "'," & AgentID & ",0,'" & EasyFC.SQLEncode(ToWXUserID) & "','text:text:" & EasyFC.SQLEncode(Msg) & "','','',getdate())")
            End If
        Else
            Dim Util As Easy.QyWeiXin.Util = New Util(AppID)
            Dim MsgText As New Easy.QyWeiXin.SendTextMessage
            MsgText.touser = ToWXUserID
            MsgText.agentid = AgentID
            MsgText.text.content = Msg
            Util.SendMessage(MsgText)
            MsgText = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Sends a prebuilt-format message to one user ID. It returns without doing anything when the
    ''' recipient or the message is empty, then either queues the raw Msg text or sends it directly.
    ''' </summary>
    Public Sub SendWeiXinMsg(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Msg As String)
        If ToWXUserID = "" Then Exit Sub
        If Msg = "" Then Exit Sub
        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & EasyFC.SQLEncode(AppID) & "'")
        If SenderAgent = "service" Then
            ' Unlike the text variants, the content is stored without a "text:text:" prefix, so
            ' this duplicate check does not match a queued text message with the same wording.
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & EasyFC.SQLEncode(AppID) & "' And FAgentID=" & AgentID & " And FToWXUserType=0 And FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='" & EasyFC.SQLEncode(Msg) & "'") = 0 Then
                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FSrcModule,FCreateTime)Values(newid(),'" & EasyFC.SQLEncode(AppID) & "'," & AgentID & ",0,'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','" & EasyFC.SQLEncode(Msg) & "','','',getdate())")
            End If
        Else
            Dim Util As Easy.QyWeiXin.Util = New Easy.QyWeiXin.Util(AppID)
            Util.Connection = Cnn
            Dim WXMsg As Easy.QyWeiXin.SendBaseMessage
            ' The message object is built by the library from Msg and the module-level UserID;
            ' only agent and recipient are set here afterwards.
            WXMsg = Util.BuildSendMsg(Msg, UserID, "")
            WXMsg.agentid = AgentID
            WXMsg.touser = ToWXUserID
            Util.SendMessage(WXMsg)
        End If
    End Sub
    ''' <summary>
    ''' Same as the overload above, but the recipient kind is explicit: 0 user, 1 department, 2 tag,
    ''' 3 everyone. The kind is stored in FToWXUserType when queued and mapped to the message's
    ''' recipient field when sent directly.
    ''' </summary>
    Public Sub SendWeiXinMsg(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserType As Int16, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Msg As String)
        If ToWXUserID = "" Then Exit Sub
        If Msg = "" Then Exit Sub
        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & EasyFC.SQLEncode(AppID) & "'")
        If SenderAgent = "service" Then
            ' The duplicate check includes the recipient kind, so the same ID queued as a user and
            ' as a party gives two separate rows.
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & EasyFC.SQLEncode(AppID) & "' And FAgentID=" & AgentID & " And FToWXUserType=" & ToWXUserType & " And FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='" & EasyFC.SQLEncode(Msg) & "'") = 0 Then
                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FSrcModule,FCreateTime)Values(newid(),'" & EasyFC.SQLEncode(AppID) & "'," & AgentID & "," & ToWXUserType & ",'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','" & EasyFC.SQLEncode(Msg) & "','','',getdate())")
            End If
        Else
            Dim Util As Easy.QyWeiXin.Util = New Easy.QyWeiXin.Util(AppID)
            Util.Connection = Cnn
            Dim WXMsg As Easy.QyWeiXin.SendBaseMessage
            WXMsg = Util.BuildSendMsg(Msg, UserID, "")
            WXMsg.agentid = AgentID
            ' Kind values other than 0 to 3 leave every recipient field unset on the message.
            Select Case ToWXUserType
                Case 0
                    WXMsg.touser = ToWXUserID
                Case 1
                    WXMsg.toparty = ToWXUserID
                Case 2
                    WXMsg.totag = ToWXUserID
                Case 3
                    ' For kind 3 the passed ID is ignored, but it still has to be non-empty to get
                    ' past the guard at the top.
                    WXMsg.touser = "@all"
            End Select
            Util.SendMessage(WXMsg)
            Util = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Sends plain text to one user. Queued content gets a "text:text:" prefix; a direct send wraps
    ''' it in a SendTextMessage rather than going through BuildSendMsg.
    ''' </summary>
    Public Sub SendWeiXinText(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Content As String)
        If ToWXUserID = "" Then Exit Sub
        If Content = "" Then Exit Sub
        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & EasyFC.SQLEncode(AppID) & "'")
        If SenderAgent = "service" Then
            ' The prefix must be repeated in the duplicate check because the stored FContent
            ' includes it; "hello" is looked up as "text:text:hello".
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & EasyFC.SQLEncode(AppID) & "' And FAgentID=" & AgentID & " And FToWXUserType=0 And FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='text:text:" & EasyFC.SQLEncode(Content) & "'") = 0 Then
                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FSrcModule,FCreateTime)Values(newid(),'" & EasyFC.SQLEncode(AppID) & "'," & AgentID & ",0,'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','text:text:" & EasyFC.SQLEncode(Content) & "','','',getdate())")
            End If
        Else
            Dim Util As Easy.QyWeiXin.Util = New Easy.QyWeiXin.Util(AppID)
            Util.Connection = Cnn
            Dim WXMsg As New Easy.QyWeiXin.SendTextMessage
            WXMsg.agentid = AgentID
            WXMsg.touser = ToWXUserID
            WXMsg.text.content = Content
            Util.SendMessage(WXMsg)
        End If
    End Sub
    ''' <summary>
    ''' Text variant with an explicit recipient kind, using the same 0 to 3 mapping as the message
    ''' overload.
    ''' </summary>
    Public Sub SendWeiXinText(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserType As Int16, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Content As String)
        If ToWXUserID = "" Then Exit Sub
        If Content = "" Then Exit Sub
        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & EasyFC.SQLEncode(AppID) & "'")
        If SenderAgent = "service" Then
            ' The duplicate check matches on kind as well as the prefixed content.
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & EasyFC.SQLEncode(AppID) & "' And FAgentID=" & AgentID & " And FToWXUserType=" & ToWXUserType & " And FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='text:text:" & EasyFC.SQLEncode(Content) & "'") = 0 Then
                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FSrcModule,FCreateTime)Values(newid(),'" & EasyFC.SQLEncode(AppID) & "'," & AgentID & "," & ToWXUserType & ",'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','text:text:" & EasyFC.SQLEncode(Content) & "','','',getdate())")
            End If
        Else
            Dim Util As Easy.QyWeiXin.Util = New Easy.QyWeiXin.Util(AppID)
            Util.Connection = Cnn
            Dim WXMsg As New Easy.QyWeiXin.SendTextMessage
            WXMsg.agentid = AgentID
            Select Case ToWXUserType
                Case 0
                    WXMsg.touser = ToWXUserID
                Case 1
                    WXMsg.toparty = ToWXUserID
                Case 2
                    WXMsg.totag = ToWXUserID
                Case 3
                    WXMsg.touser = "@all"
            End Select
            WXMsg.text.content = Content
            Util.SendMessage(WXMsg)
            Util = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Delivers one scheme's content to a recipient string. In reply-processing mode with a waiting
    ''' reply record, it queues the message together with the scheme, process item, process user,
    ''' reply keys and source module. Otherwise it splits the recipient list and sends each entry
    ''' through SendWeiXinMsg. When Prompt is True it also asks the user about resends and reports
    ''' messages that are already pending.
    ''' </summary>
    Private Sub SendWeiXin(ByVal SchemeID As String, ByVal ReplyProc As Boolean, ByVal ProcItemID As Integer, ByVal ProcUserID As String, ByVal ReplyKeys As String, ByVal SrcModule As String, ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Content As String, Optional ByVal Prompt As Boolean = False)
        Dim ToWXUserIDs() As String
        If ToWXUserID = "" Then Exit Sub
        If Content = "" Then Exit Sub
        If ReplyProc Then
            ' The whole ToWXUserID string is compared here without splitting, so a comma-separated
            ' list only matches a ReplyWait row holding the same full string.
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_ReplyWait Where FAppID='" & EasyFC.SQLEncode(AppID) & "' And FAgentID=" & AgentID & " And FSchemeID='" & EasyFC.SQLEncode(SchemeID) & "' And FWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "'") > 0 Then
                If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & EasyFC.SQLEncode(AppID) & "' And FAgentID=" & AgentID & " And FToWXUserType=0 And FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='" & EasyFC.SQLEncode(Content) & "'") = 0 Then
                    ' OrElse short-circuits, so the dialog only appears when Prompt is True and
                    ' t_WeiXin_His already holds this exact content for the scheme and user.
                    ' Answering No skips the insert; any other answer queues it again.
                    If Prompt = False OrElse Not (Cnn.GetSingleValue("Select count(*) from t_WeiXin_His Where FAppID='" & EasyFC.SQLEncode(AppID) & "' And FAgentID=" & AgentID & " And FSchemeID='" & EasyFC.SQLEncode(SchemeID) & "' And FToWXUserType=0 And FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='" & EasyFC.SQLEncode(Content) & "'") > 0) OrElse MsgBox("该微信已发送，是否重新发送？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") <> MsgBoxResult.No Then
                        ' This path writes straight to t_WeiXin_New without consulting
                        ' FSenderAgent, and records the scheme and reply data that the plain send
                        ' methods leave empty.
                        Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FProcItemID,FProcUserID,FDynReplyKeys,FSrcModule,FCreateTime)Values(newid(),'" & EasyFC.SQLEncode(AppID) & "'," & AgentID & ",0,'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','" & EasyFC.SQLEncode(Content) & "','" & EasyFC.SQLEncode(SchemeID) & "'," & ProcItemID & ",'" & EasyFC.SQLEncode(ProcUserID) & "','" & EasyFC.SQLEncode(ReplyKeys) & "','" & EasyFC.SQLEncode(SrcModule) & "',getdate())")
                    End If
                Else
                    ' An identical message is already waiting, so nothing is inserted; the notice
                    ' is only shown for interactive callers.
                    If Prompt Then
                        MsgBox("该微信已在待发送缓冲区！[如果微信长时间处于待发送缓冲区则请检查微信发送模块是否正常。]", MsgBoxStyle.Information, "提示")
                    End If
                End If
            Else
                ' Entries are not trimmed, so " party:5" with a leading space fails the prefix
                ' test and is sent as a user ID.
                ToWXUserIDs = Split(ToWXUserID, ",")
                Dim Index As Integer

                For Index = 0 To ToWXUserIDs.Length - 1
                    ' Prefixes are matched case-insensitively. For "li,PARTY:12,tag:3,@ALL" the
                    ' entries go out as user "li", department "12", tag "3" and everyone.
                    If LCase(Left(ToWXUserIDs(Index), 6)) = "party:" Then
                        SendWeiXinMsg(AppID, AgentID, 1, Mid(ToWXUserIDs(Index), 7), ToName, ToCorp, Content)
                    ElseIf LCase(Left(ToWXUserIDs(Index), 4)) = "tag:" Then
                        SendWeiXinMsg(AppID, AgentID, 2, Mid(ToWXUserIDs(Index), 5), ToName, ToCorp, Content)
                    ElseIf LCase(ToWXUserIDs(Index)) = "@all" Then
                        SendWeiXinMsg(AppID, AgentID, 3, ToWXUserIDs(Index), ToName, ToCorp, Content)
                    Else
                        ' Plain entries use the user-only overload; an empty entry from ",,"
                        ' returns at that overload's empty-ID guard.
                        SendWeiXinMsg(AppID, AgentID, ToWXUserIDs(Index), ToName, ToCorp, Content)
                    End If
                Next
            End If
        Else
            ToWXUserIDs = Split(ToWXUserID, ",")
            Dim Index As Integer

            For Index = 0 To ToWXUserIDs.Length - 1
                If LCase(Left(ToWXUserIDs(Index), 6)) = "party:" Then
                    SendWeiXinMsg(AppID, AgentID, 1, Mid(ToWXUserIDs(Index), 7), ToName, ToCorp, Content)
                ElseIf LCase(Left(ToWXUserIDs(Index), 4)) = "tag:" Then
                    SendWeiXinMsg(AppID, AgentID, 2, Mid(ToWXUserIDs(Index), 5), ToName, ToCorp, Content)
                ElseIf LCase(ToWXUserIDs(Index)) = "@all" Then
                    SendWeiXinMsg(AppID, AgentID, 3, ToWXUserIDs(Index), ToName, ToCorp, Content)
                Else
                    SendWeiXinMsg(AppID, AgentID, ToWXUserIDs(Index), ToName, ToCorp, Content)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Resolves the recipient name and corp, each either as a literal or as the single value of a
    ''' query, then hands everything to SendWeiXin.
    ''' </summary>
    Private Sub SendWeiXin_SetNameCorp(ByVal SchemeID As String, ByVal ReplyProc As Boolean, ByVal ProcItemID As Integer, ByVal ProcUserID As String, ByVal ReplyKeys As String, ByVal SrcModule As String, ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal ToNameSet As String, ByVal ToCorpSet As String, ByVal Content As String, Optional ByVal Prompt As Boolean = False)
        Dim LToName As String
        ' A value counts as a query only if, after trimming, its first seven characters are
        ' "select " in any case; "SELECT FName from ..." runs, "Li" is used as is.
        If LCase(Left(Trim(ToNameSet), 7)) <> "select " Then
            LToName = ToNameSet
        Else
            LToName = Cnn.GetSingleValue(ToNameSet)
        End If
        Dim LToCorp As String
        If LCase(Left(Trim(ToCorpSet), 7)) <> "select " Then
            LToCorp = ToCorpSet
        Else
            LToCorp = Cnn.GetSingleValue(ToCorpSet)
        End If
        SendWeiXin(SchemeID, ReplyProc, ProcItemID, ProcUserID, ReplyKeys, SrcModule, AppID, AgentID, ToWXUserID, LToName, LToCorp, Content, Prompt)
    End Sub
    ''' <summary>
    ''' Expands a recipient setting into individual sends. A literal passes straight through. A
    ''' one-column query result gives one recipient string per row. A result with two or more
    ''' columns gives a key in column 0 and a recipient in column 1, and names and corps are matched
    ''' to each row by that key.
    ''' </summary>
    Private Sub SendWeiXin_Set(ByVal SchemeID As String, ByVal ReplyProc As Boolean, ByVal ProcItemID As Integer, ByVal ProcUserID As String, ByVal ReplyKeys As String, ByVal SrcModule As String, ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserIDSet As String, ByVal ToNameSet As String, ByVal ToCorpSet As String, ByVal Content As String, Optional ByVal Prompt As Boolean = False)
        Dim DT As DataTable
        If LCase(Left(Trim(ToWXUserIDSet), 7)) <> "select " Then
            SendWeiXin_SetNameCorp(SchemeID, ReplyProc, ProcItemID, ProcUserID, ReplyKeys, SrcModule, AppID, AgentID, ToWXUserIDSet, ToNameSet, ToCorpSet, Content, Prompt)
        Else
            DT = Cnn.GetDataTable(ToWXUserIDSet)
            Dim Row As DataRow
            ' In this mode the name and corp settings are resolved again for every row by
            ' SendWeiXin_SetNameCorp, so a name query runs once per recipient row.
            If DT.Columns.Count = 1 Then
                For Each Row In DT.Rows
                    SendWeiXin_SetNameCorp(SchemeID, ReplyProc, ProcItemID, ProcUserID, ReplyKeys, SrcModule, AppID, AgentID, Row(0), ToNameSet, ToCorpSet, Content, Prompt)
                Next
            Else
                ' Keyed mode: for example, recipient query "select FEmpID, FWXUserID ..." combined
                ' with name query "select FEmpID, FName ..." gives each employee the name from the
                ' row with the same FEmpID.
                Dim DTName As DataTable
                Dim TmpToName As String
                If LCase(Left(Trim(ToNameSet), 7)) = "select " Then
                    DTName = Cnn.GetDataTable(ToNameSet)
                    ' A one-column name query yields the first row's value for every recipient,
                    ' and the table is dropped so the per-row lookup below is skipped. With zero
                    ' rows the name stays unset.
                    If DTName.Columns.Count = 1 Then
                        If DTName.Rows.Count > 0 Then
                            TmpToName = DTName.Rows(0)(0)
                        End If
                        DTName.Dispose()
                        DTName = Nothing
                    End If
                Else
                    ' A literal name is used for every recipient row.
                    TmpToName = ToNameSet
                End If
                Dim DTCorp As DataTable
                Dim TmpToCorp As String
                If LCase(Left(Trim(ToCorpSet), 7)) = "select " Then
                    DTCorp = Cnn.GetDataTable(ToCorpSet)
                    If DTCorp.Columns.Count = 1 Then
                        If DTCorp.Rows.Count > 0 Then
                            TmpToCorp = DTCorp.Rows(0)(0)
                        End If
                        DTCorp.Dispose()
                        DTCorp = Nothing
                    End If
                Else
                    TmpToCorp = ToCorpSet
                End If
                ' DTName or DTCorp is still present only when its query returned two or more
                ' columns.
                For Each Row In DT.Rows
                    If DTName IsNot Nothing Then
                        Dim Row2 As DataRow
                        TmpToName = ""
                        ' Every row is scanned, so with duplicate keys the last matching row wins;
                        ' no match leaves the name empty.
                        For Each Row2 In DTName.Rows
                            If Row2(0) = Row(0) Then
                                TmpToName = Row2(1)
                            End If
                        Next
                    End If
                    If DTCorp IsNot Nothing Then
                        Dim Row2 As DataRow
                        TmpToCorp = ""
                        For Each Row2 In DTCorp.Rows
                            If Row2(0) = Row(0) Then
                                TmpToCorp = Row2(1)
                            End If
                        Next
                    End If
                    ' The recipient string comes from column 1 and may itself be a comma-separated
                    ' list that SendWeiXin splits.
                    SendWeiXin(SchemeID, ReplyProc, ProcItemID, ProcUserID, ReplyKeys, SrcModule, AppID, AgentID, Row(1), TmpToName, TmpToCorp, Content, Prompt)
                Next
                If DTName IsNot Nothing Then
                    DTName.Dispose()
                    DTName = Nothing
                End If
                If DTCorp IsNot Nothing Then
                    DTCorp.Dispose()
                    DTCorp = Nothing
                End If
            End If
            DT.Dispose()
            DT = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Source of the bill events handled below; the Handles clauses attach those handlers through
    ''' this field.
    ''' </summary>
    Private WithEvents BillEvent As EasyBill.EventHandler = EasyBill.EventHandler
    Private Function SetText(ByVal dw As EasyBill.DataWindow, ByVal Text As String) As String
        Dim p_StartIndex As Integer
        Dim p_LastIndex As Integer
        Dim p_FieldName As String
        Dim p_Item As Object
        Dim p_Value As String
        Dim p_AC As Integer
        Dim p_SubStr, p_Part As String
        Dim p_RowIndex As Integer
        Dim p_PartIndex As Integer
        Dim p_TmpGrid As EasyGrid.EasyGrid
        ' Decided once on the original text: a template that is itself a select query gets each
        ' substituted value escaped so the value cannot break its quoting.
        Dim p_IsSql As Boolean = LCase(Left(Trim(Text), 7)) = "select "
        Dim p_Resolved As Boolean
        ' For example, "Hi [FName]!" with FName "Li": the "[" is found at 4 and the "]" at 10,
        ' giving field "FName" and text "Hi Li!". The next search starts at 6.
        p_StartIndex = InStr(Text, "[")
        Do While p_StartIndex > 0
            p_Value = ""
            p_Resolved = True
            ' The closing bracket is searched after the opening one; without any, the loop ends
            ' and the remaining text is returned unchanged.
            p_LastIndex = InStr(p_StartIndex + 1, Text, "]")
            If p_LastIndex > 0 Then
                ' Runs of "[" collapse to the innermost one, so "[[Qty]" expands Qty and keeps one
                ' literal "[" before the value.
                Do While Mid(Text, p_StartIndex + 1, 1) = "["
                    p_StartIndex = p_StartIndex + 1
                Loop
                p_FieldName = Mid(Text, p_StartIndex + 1, p_LastIndex - p_StartIndex - 1)
                ' Names starting with "@" are looked up by EasyWhere; "[]" has an empty name and
                ' is simply removed.
                If Left(p_FieldName, 1) = "@" Then
                    p_Value = EasyWhere.GetSysVariableValue(p_FieldName)
                ElseIf p_FieldName <> "" Then
                    ' A name matching an editor on the form takes that editor's value before any
                    ' grid syntax is considered.
                    p_Item = dw.BaseItemEditor(p_FieldName)
                    If p_Item IsNot Nothing Then
                        p_Value = p_Item.Value
                    Else
                        ' Otherwise a dot marks grid syntax: the text before the first dot names
                        ' the grid, and an optional numeric segment after it picks the row.
                        p_AC = InStr(p_FieldName, ".")
                        If p_AC > 0 Then
                            p_TmpGrid = dw.Grid(Left(p_FieldName, p_AC - 1))
                            If p_TmpGrid IsNot Nothing Then
                                p_SubStr = Mid(p_FieldName, p_AC + 1)
                                p_RowIndex = 0
                                p_AC = InStr(p_SubStr, ".")
                                If p_AC > 0 Then
                                    ' Val reads the row segment, so "Lines.2.Qty" selects the
                                    ' second row, and a non-numeric segment becomes 0, meaning all
                                    ' rows.
                                    p_RowIndex = Val(Left(p_SubStr, p_AC - 1))
                                    p_SubStr = Mid(p_SubStr, p_AC + 1)
                                End If
                                ' A row index of 0, or no index, takes every row, joined by
                                ' spaces; an index n from 1 takes the n-th row. Example:
                                ' "[Lines.Qty+pcs]" over two rows with Qty 3 and 5 gives "3pcs 5pcs".
                                If p_RowIndex = 0 Then
                                    For p_RowIndex = 0 To p_TmpGrid.Rows.Count - 1
                                        If p_RowIndex > 0 Then
                                            p_Value = p_Value & " "
                                        End If
                                        For p_PartIndex = 1 To EasyFC.GetSubStringN(p_SubStr, "+")
                                            p_Part = EasyFC.GetSubString(p_SubStr, "+", p_PartIndex)
                                            ' Each "+"-separated part that names a grid column
                                            ' contributes that cell; any other part is copied
                                            ' literally, which lets templates mix text with cells.
                                            p_AC = p_TmpGrid.Cols.IndexOf(p_Part, False)
                                            If p_AC >= 0 Then
                                                p_Value = p_Value & p_TmpGrid.Item(p_RowIndex, p_AC)
                                            Else
                                                p_Value = p_Value & p_Part
                                            End If
                                        Next
                                    Next
                                Else
                                    For p_PartIndex = 1 To EasyFC.GetSubStringN(p_SubStr, "+")
                                        p_Part = EasyFC.GetSubString(p_SubStr, "+", p_PartIndex)
                                        p_AC = p_TmpGrid.Cols.IndexOf(p_Part, False)
                                        If p_AC >= 0 Then
                                            ' The row number in the template counts from 1 while
                                            ' grid rows count from 0, hence the minus one.
                                            p_Value = p_Value & p_TmpGrid.Item(p_RowIndex - 1, p_AC)
                                        Else
                                            p_Value = p_Value & p_Part
                                        End If
                                    Next
                                End If
                            Else
                                ' Unknown grid: the placeholder is put back as written and marked
                                ' unresolved so it is not escaped.
                                p_Value = "[" & p_FieldName & "]"
                                p_Resolved = False
                            End If
                        Else
                            p_Value = "[" & p_FieldName & "]"
                            p_Resolved = False
                        End If
                    End If
                End If
                ' Only values that were actually resolved are escaped; restored placeholders keep
                ' their brackets unaltered.
                If p_IsSql AndAlso p_Resolved Then
                    p_Value = EasyFC.SQLEncode(p_Value)
                End If
                Text = Left(Text, p_StartIndex - 1) & p_Value & Mid(Text, p_LastIndex + 1)
            Else
                ' No "]" follows, so nothing further can be expanded.
                Exit Do
            End If
            ' Searching resumes after the inserted value, so brackets inside a substituted value
            ' are never expanded again.
            p_StartIndex = InStr(p_StartIndex + Len(p_Value), Text, "[")
        Loop
        Return Text
    End Function

    ''' <summary>
    ''' After a bill is checked at a given level, it reads that level's check flag from the bill's
    ''' table. A set flag fires the 'Check&lt;level&gt;' schemes and a cleared one the
    ''' 'Return&lt;level&gt;' schemes. Each scheme's four templates are expanded against the bill's
    ''' data window.
    ''' </summary>
    Private Sub BillEvent_AfterCheck(ByVal sender As Object, ByVal e As EasyBill.EventHandler.CheckEventArgs) Handles BillEvent.AfterCheck
        ' The column name is built from the level, so level 2 reads FCheck2 from the table the
        ' data window updates, for this bill ID.
        If CBool(Cnn.GetSingleValue("Select FCheck" & e.Level & " from " & e.DataWindow.UpdateTableName & " Where FBillID=" & e.BillID)) Then
            Dim DT As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & EasyFC.SQLEncode(e.TemplateID) & "' And FCreateWhen='Check" & e.Level & "' And FActive=1 Order By FIndex")
            Dim Row As DataRow
            For Each Row In DT.Rows
                ' Schemes run in FIndex order. The bill ID becomes the process item, process user
                ' and reply keys stay empty, and Prompt keeps its default of False.
                SendWeiXin_Set(Row("FSchemeID"), Row("FReplyProc"), e.BillID, "", "", "单据系统", Row("FAppID"), Row("FAgentID"), SetText(e.DataWindow, Row("FReceiveWXUserID")), SetText(e.DataWindow, Row("FReceiveName")), SetText(e.DataWindow, Row("FReceiveCorp")), SetText(e.DataWindow, Row("FContent")))
            Next
            DT.Dispose()
            DT = Nothing
        Else
            Dim DT As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & EasyFC.SQLEncode(e.TemplateID) & "' And FCreateWhen='Return" & e.Level & "' And FActive=1 Order By FIndex")
            Dim Row As DataRow
            For Each Row In DT.Rows
                SendWeiXin_Set(Row("FSchemeID"), Row("FReplyProc"), e.BillID, "", "", "单据系统", Row("FAppID"), Row("FAgentID"), SetText(e.DataWindow, Row("FReceiveWXUserID")), SetText(e.DataWindow, Row("FReceiveName")), SetText(e.DataWindow, Row("FReceiveCorp")), SetText(e.DataWindow, Row("FContent")))
            Next
            DT.Dispose()
            DT = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Fires the 'Save' schemes for the bill's template after a save, with the same template
    ''' expansion as the check handler.
    ''' </summary>
    Private Sub BillEvent_AfterSave(ByVal sender As Object, ByVal e As EasyBill.EventHandler.AfterSaveEventArgs) Handles BillEvent.AfterSave
        Dim DT As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & EasyFC.SQLEncode(e.TemplateID) & "' And FCreateWhen='Save' And FActive=1 Order By FIndex")
        Dim Row As DataRow
        For Each Row In DT.Rows
            SendWeiXin_Set(Row("FSchemeID"), Row("FReplyProc"), e.BillID, "", "", "单据系统", Row("FAppID"), Row("FAgentID"), SetText(e.DataWindow, Row("FReceiveWXUserID")), SetText(e.DataWindow, Row("FReceiveName")), SetText(e.DataWindow, Row("FReceiveCorp")), SetText(e.DataWindow, Row("FContent")))
        Next
        DT.Dispose()
        DT = Nothing
    End Sub

    ''' <summary>
    ''' Fires the 'UnCheck&lt;level&gt;' schemes; no flag is read here, unlike the check handler.
    ''' </summary>
    Private Sub BillEvent_AfterUnCheck(ByVal sender As Object, ByVal e As EasyBill.EventHandler.CheckEventArgs) Handles BillEvent.AfterUnCheck
        Dim DT As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & EasyFC.SQLEncode(e.TemplateID) & "' And FCreateWhen='UnCheck" & e.Level & "' And FActive=1 Order By FIndex")
        Dim Row As DataRow
        For Each Row In DT.Rows
            SendWeiXin_Set(Row("FSchemeID"), Row("FReplyProc"), e.BillID, "", "", "单据系统", Row("FAppID"), Row("FAgentID"), SetText(e.DataWindow, Row("FReceiveWXUserID")), SetText(e.DataWindow, Row("FReceiveName")), SetText(e.DataWindow, Row("FReceiveCorp")), SetText(e.DataWindow, Row("FContent")))
        Next
        DT.Dispose()
        DT = Nothing
    End Sub

    ''' <summary>
    ''' Fires schemes bound to the clicked command's name. This is the only bill handler that passes
    ''' Prompt = True, so resend questions and pending-buffer notices only appear here.
    ''' </summary>
    Private Sub BillEvent_CommandClick(ByVal sender As Object, ByVal e As EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.CommandClick
        Dim DT As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & EasyFC.SQLEncode(e.TemplateID) & "' And FCreateWhen='CommandClick' And FCommandName='" & EasyFC.SQLEncode(e.CommandName) & "' And FActive=1 Order By FIndex")
        Dim Row As DataRow
        For Each Row In DT.Rows
            SendWeiXin_Set(Row("FSchemeID"), Row("FReplyProc"), e.BillID, "", "", "单据系统", Row("FAppID"), Row("FAgentID"), SetText(e.DataWindow, Row("FReceiveWXUserID")), SetText(e.DataWindow, Row("FReceiveName")), SetText(e.DataWindow, Row("FReceiveCorp")), SetText(e.DataWindow, Row("FContent")), True)
        Next
        DT.Dispose()
        DT = Nothing
    End Sub
    ''' <summary>
    ''' Source of the OA approval events handled below.
    ''' </summary>
    Private WithEvents OAEvent As OA.EventHandler = EasyOA.EventHandler
    Private Sub OAEvent_AfterExaminePass(ByVal sender As Object, ByVal e As OA.EventHandler.ExaminePassEventArgs) Handles OAEvent.AfterExaminePass
        Dim DT As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & EasyFC.SQLEncode(e.QueryID) & "' And FCreateWhen='OAExamineFinal' And FActive=1 Order By FIndex")
        If DT.Rows.Count > 0 Then
            ' The user ID is the text after the first "U" in FromID; a FromID ending in "U15"
            ' gives 15, which is then looked up in t_User for its FEmpID.
            Dim UID As Integer = Mid(e.FromID, InStr(e.FromID, "U") + 1)
            Dim EmpID As Integer = Cnn.GetSingleValue("Select FEmpID from t_User Where FID=" & UID)
            Dim Row As DataRow
            For Each Row In DT.Rows
                ' The employee ID is substituted textually before SetText runs, so the token never
                ' reaches SetText's placeholder handling.
                SendWeiXin_Set(Row("FSchemeID"), Row("FReplyProc"), e.DataForm.CurBillID, "", "", "单据系统", Row("FAppID"), Row("FAgentID"), SetText(e.DataForm, Replace(Row("FReceiveWXUserID"), "@OA_ReceiveEmpID", EmpID)), SetText(e.DataForm, Replace(Row("FReceiveName"), "@OA_ReceiveEmpID", EmpID)), SetText(e.DataForm, Replace(Row("FReceiveCorp"), "@OA_ReceiveEmpID", EmpID)), SetText(e.DataForm, Replace(Row("FContent"), "@OA_ReceiveEmpID", EmpID)))
            Next
        End If
        DT.Dispose()
        DT = Nothing
    End Sub

    ''' <summary>
    ''' Same as the pass handler, but for returned approvals and the 'OAExamineReturn' schemes.
    ''' </summary>
    Private Sub OAEvent_AfterExamineReturn(ByVal sender As Object, ByVal e As OA.EventHandler.ExamineReturnEventArgs) Handles OAEvent.AfterExamineReturn
        Dim DT As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & EasyFC.SQLEncode(e.QueryID) & "' And FCreateWhen='OAExamineReturn' And FActive=1 Order By FIndex")
        If DT.Rows.Count > 0 Then
            Dim UID As Integer = Mid(e.FromID, InStr(e.FromID, "U") + 1)
            Dim EmpID As Integer = Cnn.GetSingleValue("Select FEmpID from t_User Where FID=" & UID)
            Dim Row As DataRow
            For Each Row In DT.Rows
                SendWeiXin_Set(Row("FSchemeID"), Row("FReplyProc"), e.DataForm.CurBillID, "", "", "单据系统", Row("FAppID"), Row("FAgentID"), SetText(e.DataForm, Replace(Row("FReceiveWXUserID"), "@OA_ReceiveEmpID", EmpID)), SetText(e.DataForm, Replace(Row("FReceiveName"), "@OA_ReceiveEmpID", EmpID)), SetText(e.DataForm, Replace(Row("FReceiveCorp"), "@OA_ReceiveEmpID", EmpID)), SetText(e.DataForm, Replace(Row("FContent"), "@OA_ReceiveEmpID", EmpID)))
            Next
        End If
        DT.Dispose()
        DT = Nothing
    End Sub

    ''' <summary>
    ''' After an approval is submitted to a next step, it fires the 'OASubmit' schemes whose
    ''' FCommandName equals that step. It also builds lettered reference-organisation choices so the
    ''' recipient can reply with a letter, passing ToID as the process user and the letter-to-code
    ''' map as reply keys.
    ''' </summary>
    Private Sub OAEvent_AfterExamineSubmit(ByVal sender As Object, ByVal e As OA.EventHandler.ExamineSubmitEventArgs) Handles OAEvent.AfterExamineSubmit
        Dim DT As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & EasyFC.SQLEncode(e.QueryID) & "' And FCreateWhen='OASubmit' And FCommandName='" & EasyFC.SQLEncode(e.ToExamineStep) & "' And FActive=1 Order By FIndex")
        If DT.Rows.Count > 0 Then
            ' Unlike the other OA handlers, the employee comes from ToID, the user the approval is
            ' passed to.
            Dim UID As Integer = Mid(e.ToID, InStr(e.ToID, "U") + 1)
            Dim EmpID As Integer = Cnn.GetSingleValue("Select FEmpID from t_User Where FID=" & UID)
            Dim BID As Integer
            ' The bill ID for the reference lookup comes from CurBillID on a bill data window and
            ' from the FID item on any other form.
            If TypeOf e.DataForm Is EasyBill.DataWindow Then
                BID = e.DataForm.CurBillID
            Else
                BID = e.DataForm.ItemValue("FID")
            End If
            Dim WXRef As String = ""
            ' An empty result skips the reference block, leaving both WXRef and RefCodes empty.
            Dim CurReferOrg As String = EasyOA.GetExamineReferToOrg(e.QueryType, e.QueryID, BID)
            Dim RefCodes As String = ""
            If CurReferOrg <> "" Then
                ' The result holds codes and labels as two sections split by a double tab, each
                ' tab-separated. "D01<tab>D02<tab><tab>Sales<tab>HR" gives codes D01, D02 and
                ' labels Sales, HR.
                Dim ReferOrgCodes() As String = Split(EasyFC.GetSubString(CurReferOrg, vbTab & vbTab, 1), vbTab)
                Dim ReferOrgLabels() As String = Split(EasyFC.GetSubString(CurReferOrg, vbTab & vbTab, 2), vbTab)
                ' The loop bound comes from the labels, so the codes section needs at least as
                ' many entries as the labels section.
                Dim TotRefers As Integer = ReferOrgLabels.Length - 1
                For ri = 0 To TotRefers
                    ' Options are lettered from "A"; the example above builds "A-Sales,B-HR".
                    WXRef = WXRef & IIf(ri > 0, ",", "") & Chr(Asc("A") + ri) & "-" & ReferOrgLabels(ri)
                    RefCodes = RefCodes & IIf(ri > 0, ",", "") & Chr(Asc("A") + ri)
                Next
                ' RefCodes becomes the letters, a tab, then the codes in the same order:
                ' "A,B<tab>D01,D02", stored as FDynReplyKeys by the reply-wait path.
                RefCodes = RefCodes & vbTab
                For ri = 0 To TotRefers
                    RefCodes = RefCodes & IIf(ri > 0, ",", "") & ReferOrgCodes(ri)
                Next
                WXRef = "(" & WXRef & ")"
            End If
            Dim Row As DataRow
            For Each Row In DT.Rows
                ' Only the content gets "[]" replaced by the lettered list, e.g. "(A-Sales,B-HR)".
                ' This is done before SetText, which would otherwise delete the empty placeholder.
                SendWeiXin_Set(Row("FSchemeID"), Row("FReplyProc"), e.DataForm.CurBillID, e.ToID, RefCodes, "单据系统", Row("FAppID"), Row("FAgentID"), SetText(e.DataForm, Replace(Row("FReceiveWXUserID"), "@OA_ReceiveEmpID", EmpID)), SetText(e.DataForm, Replace(Row("FReceiveName"), "@OA_ReceiveEmpID", EmpID)), SetText(e.DataForm, Replace(Row("FReceiveCorp"), "@OA_ReceiveEmpID", EmpID)), SetText(e.DataForm, Replace(Replace(Row("FContent"), "[]", WXRef), "@OA_ReceiveEmpID", EmpID)))
            Next
        End If
        DT.Dispose()
        DT = Nothing
    End Sub
End Module
