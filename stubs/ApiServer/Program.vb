' Stand-in for the enterprise WeChat API server: listens on 127.0.0.1 at the port given as the
' first argument, takes POST /cgi-bin/message/send, prints each message it got on one line and
' answers {"errcode":0,"errmsg":"ok"}; a body that is not a message gets a non-zero errcode.
Imports System.IO
Imports System.Net
Imports System.Text
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Module Program
    Sub Main(ByVal args() As String)
        Dim listener As New HttpListener
        Dim prefix As String = "http://127.0.0.1:" & If(args.Length > 0, args(0), "8090") & "/"
        listener.Prefixes.Add(prefix)
        listener.Start()
        Console.WriteLine("listening on " & prefix)
        Do
            Dim ctx As HttpListenerContext = listener.GetContext()
            Dim answer As String
            If ctx.Request.HttpMethod <> "POST" OrElse ctx.Request.Url.AbsolutePath <> "/cgi-bin/message/send" Then
                ctx.Response.StatusCode = 404
                answer = "{""errcode"":404,""errmsg"":""not found""}"
            Else
                Dim body As String = New StreamReader(ctx.Request.InputStream, Encoding.UTF8).ReadToEnd()
                answer = Reply(body)
            End If
            Dim bytes() As Byte = Encoding.UTF8.GetBytes(answer)
            ctx.Response.ContentType = "application/json; charset=utf-8"
            ctx.Response.OutputStream.Write(bytes, 0, bytes.Length)
            ctx.Response.Close()
        Loop
    End Sub

    ' A message names a type, an agent and at least one receiver.
    Private Function Reply(ByVal Body As String) As String
        Try
            Dim msg As JObject = JObject.Parse(Body)
            If msg("msgtype") Is Nothing OrElse msg("agentid") Is Nothing Then Return "{""errcode"":40008,""errmsg"":""invalid message type""}"
            If msg("touser") Is Nothing AndAlso msg("toparty") Is Nothing AndAlso msg("totag") Is Nothing Then Return "{""errcode"":40031,""errmsg"":""invalid user list""}"
            Console.WriteLine(msg.ToString(Formatting.None))
            Return "{""errcode"":0,""errmsg"":""ok""}"
        Catch ex As JsonReaderException
            Return "{""errcode"":47001,""errmsg"":""data format error""}"
        End Try
    End Function
End Module
