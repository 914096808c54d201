' The example host program: opens (or creates) the database named by EASY_DB (default easy.db in
' the current folder), loads the plug-in and runs one command.
Module Program
    Private Const Usage As String = "commands:" & vbLf &
        "  send                                 open the send dialog" & vbLf &
        "  text APPID AGENTID USERID TEXT        WeiXin.SendWeiXinText" & vbLf &
        "  bill save|check N|return N|uncheck N|command NAME   on sales order 1" & vbLf &
        "  oa pass|return FROMID TOID           e.g. oa pass U12 U13" & vbLf &
        "  oa submit FROMID TOID STEP           e.g. oa submit U13 U12 部门经理审批"

    Function Main(ByVal args() As String) As Integer
        If args.Length = 0 Then
            Console.WriteLine(Usage)
            ' Return 2 with the usage text when no command is given; an unknown command below does
            ' the same, while a command that runs through returns 0.
            Return 2
        End If
        ' If() falls back to easy.db only when EASY_DB is unset, and OpenDatabase builds the file
        ' from the schema scripts if it does not exist yet.
        Dim cnn As EasyDBConnection = OpenDatabase(If(Environment.GetEnvironmentVariable("EASY_DB"), "easy.db"))
        ' The plug-in acts for user 12, and the bill and oa commands below always work on sales
        ' order 1.
        Dim wx As Easy.Win.QyWeiXin.WeiXin = CreateWeiXin(cnn, 12)
        Select Case args(0)
            Case "send"
                wx.SendWeiXin()
            Case "text"
                ' args(1) to args(4) are read without a length check, so fewer than four words
                ' after text raise IndexOutOfRangeException, and a non-numeric AGENTID makes CInt
                ' throw.
                wx.SendWeiXinText(args(1), CInt(args(2)), args(3), args(4))
            Case "bill"
                ' The third word is the level for check, return and uncheck and the command name
                ' for command; save needs none, so an empty argument is passed.
                BillAction(cnn, args(1), 1, If(args.Length > 2, args(2), ""))
            Case "oa"
                OAAction(cnn, args(1), 1, args(2), args(3), If(args.Length > 4, args(4), ""))
            Case Else
                Console.WriteLine(Usage)
                Return 2
        End Select
        ' The message count is read after every command that ran, so two runs can be compared to
        ' see whether a command added rows to t_WeiXin_New.
        Console.WriteLine("t_WeiXin_New now holds " & cnn.GetSingleValue("Select count(*) from t_WeiXin_New") & " message(s).")
        Return 0
    End Function
End Module
