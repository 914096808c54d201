' Stand-in for the Easy.QyWeiXin API client: builds a message and posts it as JSON to the WeChat
' API address from the setting QYWEIXIN_API (an environment variable), which points at the
' stand-in server (stubs/ApiServer) on this machine.
Imports System.Net
Imports Easy.Win.DB
Imports Newtonsoft.Json
Imports Newtonsoft.Json.Linq

Namespace Easy.QyWeiXin
    Public Class SendBaseMessage
        Public Property touser As String
        Public Property toparty As String
        Public Property totag As String
        Public Property msgtype As String
        Public Property agentid As Integer
    End Class

    Public Class SendTextMessage
        Inherits SendBaseMessage

        Public Class TextContent
            Public Property content As String
        End Class

        Public Property text As New TextContent

        Public Sub New()
            msgtype = "text"
        End Sub
    End Class

    Public Class Util
        Public ReadOnly Property AppID As String
        Public Property Connection As EasyDBConnection

        Public Sub New(ByVal AppID As String)
            Me.AppID = AppID
        End Sub

        ' A "text:text:<content>" message, or plain text, becomes a text message.
        Public Function BuildSendMsg(ByVal Msg As String, ByVal UserID As Integer, ByVal Extra As String) As SendBaseMessage
            Dim m As New SendTextMessage
            m.text.content = If(Msg.StartsWith("text:text:"), Msg.Substring(10), Msg)
            Return m
        End Function

        ' Posts the message; a non-zero errcode from the server fails with its errmsg.
        Public Sub SendMessage(ByVal Msg As SendBaseMessage)
            Dim api As String = If(Environment.GetEnvironmentVariable("QYWEIXIN_API"), "http://127.0.0.1:8090")
            Dim body As String = JsonConvert.SerializeObject(Msg, New JsonSerializerSettings With {.NullValueHandling = NullValueHandling.Ignore})
            Using client As New WebClient With {.Encoding = Text.Encoding.UTF8}
                client.Headers(HttpRequestHeader.ContentType) = "application/json; charset=utf-8"
                Dim answer As JObject = JObject.Parse(client.UploadString(api.TrimEnd("/"c) & "/cgi-bin/message/send", body))
                If CInt(answer("errcode")) <> 0 Then Throw New Exception(CStr(answer("errmsg")))
            End Using
        End Sub
    End Class
End Namespace
