' WeiXin.SendWeiXinText and direct sending through Easy.QyWeiXin to the stand-in API server.
Public Class TextTests
    Implements IDisposable

    ''' <summary>
    ''' The server's standard output is both its readiness signal and its message log; each Received
    ''' call reads the next line.
    ''' </summary>
    Private ReadOnly Server As Process
    Private ReadOnly Cnn As EasyDBConnection = NewHost()

    ' Starts the stand-in API server on a free local port and points the client's setting at it.
    Public Sub New()
        ' Port 0 lets the OS pick a free port. The probe is stopped so the server can bind it.
        Dim probe As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        probe.Start()
        Dim port As Integer = CType(probe.LocalEndpoint, Net.IPEndPoint).Port
        probe.Stop()
        Server = Process.Start(New ProcessStartInfo("mono", """" & Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ApiServer.exe") & """ " & port) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the server prints its first line, so no request is sent before it listens.
        Assert.StartsWith("listening", Server.StandardOutput.ReadLine())
        Environment.SetEnvironmentVariable("QYWEIXIN_API", "http://127.0.0.1:" & port)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The constructor starts a server for each test, so each one is killed here.
        Server.Kill()
    End Sub

    ' The next message the server printed, as JSON.
    Private Function Received() As String
        Return Server.StandardOutput.ReadLine()
    End Function

    <Fact>
    Public Sub SendWeiXinText_DirectCorpPostsAtOnce_ServiceCorpQueuesOnce()
        ' Sending through wxcorpb posts at once, and the server prints the JSON it received.
        WeiXin.SendWeiXinText(Cnn, "wxcorpb", 1000001, "chenqi", "你好")
        Assert.Equal("{""text"":{""content"":""你好""},""touser"":""chenqi"",""msgtype"":""text"",""agentid"":1000001}", Received())
        Dim wx As New WeiXin With {.Connection = Cnn}
        wx.SendWeiXinText(2, "zhangsan", "开会")
        wx.SendWeiXinText(2, "zhangsan", "开会")
        wx.SendWeiXinText("lisi", "")
        wx.SendWeiXinText("", "开会")
        ' Two identical type-1 group sends also leave a single row.
        ModWeiXin.SendWeiXinText("wxcorpa", 1, 1, "2", "销售部", "总部", "a:b")
        ModWeiXin.SendWeiXinText("wxcorpa", 1, 1, "2", "销售部", "总部", "a:b")
        Assert.Equal({"0|zhangsan|||text:text:开会", "1|2|销售部|总部|text:text:a:b"}, Queued(Cnn))
        Assert.Equal("wxcorpa", Cnn.GetSingleValue("Select FAppID from t_WeiXin_New Where FAgentID=2"))
    End Sub

    <Fact>
    Public Sub TypedSend_DirectCorp_ReachesEachTarget_AndFailsOnTheServersErrcode()
        ' Types 0 to 2 send x1 as user, party and tag; type 3 ignores it and sends to @all.
        For Each type As Short In {0, 1, 2, 3}
            SendWeiXinMsg("wxcorpb", 1000002, type, "x1", "", "", "text:text:到货")
        Next
        Assert.Equal({"""touser"":""x1""", """toparty"":""x1""", """totag"":""x1""", """touser"":""@all"""}, Enumerable.Range(0, 4).Select(Function(i) Received().Split(","c)(1)))
        ' Type 4 makes the server answer with an error, and the send throws with the server's
        ' message as its text.
        Dim ex As Exception = Assert.ThrowsAny(Of Exception)(Sub() SendWeiXinMsg("wxcorpb", 1000002, 4, "x1", "", "", "到货"))
        Assert.Equal("invalid user list", ex.Message)
    End Sub
End Class
