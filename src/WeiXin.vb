' Wraps the ModWeiXin module to send WeChat text notifications, either through the frmSend dialog
' or directly in code. Overloads that omit the app ID read it from the first t_weixin row with
' FType=1, and those that omit the agent ID pass 0. Instance overloads query through Cnn, which
' Connection sets, so Connection must be assigned before calling them. Shared overloads instead
' assign the supplied connection to ModWeiXin.Cnn before sending.
Imports System.Windows.Forms
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
'''<summary>
'''微信api
'''</summary>
Public Class WeiXin
    '''<summary>
    ''' 数据库链接
    '''</summary>
    Public Property Connection As EasyDBConnection
        Get
            Return Cnn
        End Get
        Set(ByVal value As EasyDBConnection)
            Cnn = value
        End Set
    End Property

    '''<summary>
    ''' 登录用户,用于跟踪日志
    '''</summary>
    Public Property UserID As Integer
        Get
            ' The user ID is kept in ModWeiXin rather than in this object, so every WeiXin
            ' instance reads and changes the same value.
            Return ModWeiXin.UserID
        End Get
        Set(ByVal value As Integer)
            ModWeiXin.UserID = value
        End Set
    End Property

    '''<summary>
    ''' 发送微信通知
    '''</summary>
    Public Sub SendWeiXin()
        Dim frm As New frmSend
        ' ShowDialog blocks until the form closes, and a modal form is not disposed on close, so
        ' it is disposed explicitly afterwards.
        frm.ShowDialog()
        frm.Dispose()
    End Sub

    '''<summary>
    ''' 发送微信通知
    '''</summary>
    Public Sub SendWeiXinText(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal Content As String)
        ModWeiXin.SendWeiXinText(AppID, AgentID, ToWXUserID, "", "", Content)
    End Sub

    '''<summary>
    ''' 发送微信通知
    '''</summary>
    Public Sub SendWeiXinText(ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal Content As String)
        ' The app ID comes from the first t_weixin row with FType=1, and Cnn must already be set.
        ModWeiXin.SendWeiXinText(CStr(Cnn.GetSingleValue("Select top 1 FAppID from t_weixin where FType=1")), AgentID, ToWXUserID, "", "", Content)
    End Sub

    '''<summary>
    ''' 发送微信通知
    '''</summary>
    Public Sub SendWeiXinText(ByVal ToWXUserID As String, ByVal Content As String)
        ' Agent ID 0 is passed when the caller gives none.
        ModWeiXin.SendWeiXinText(CStr(Cnn.GetSingleValue("Select top 1 FAppID from t_weixin where FType=1")), 0, ToWXUserID, "", "", Content)
    End Sub

    '''<summary>
    ''' 发送微信通知
    '''</summary>
    Public Shared Sub SendWeiXinText(ByVal Cnn As EasyDBConnection, ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal Content As String)
        ' The module connection is replaced before sending and stays set after this call returns.
        ModWeiXin.Cnn = Cnn
        ModWeiXin.SendWeiXinText(AppID, AgentID, ToWXUserID, "", "", Content)
    End Sub

    '''<summary>
    ''' 发送微信通知
    '''</summary>
    Public Shared Sub SendWeiXinText(ByVal Cnn As EasyDBConnection, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal Content As String)
        ModWeiXin.Cnn = Cnn
        ModWeiXin.SendWeiXinText(CStr(Cnn.GetSingleValue("Select top 1 FAppID from t_weixin where FType=1")), AgentID, ToWXUserID, "", "", Content)
    End Sub

    '''<summary>
    ''' 发送微信通知
    '''</summary>
    Public Shared Sub SendWeiXinText(ByVal Cnn As EasyDBConnection, ByVal ToWXUserID As String, ByVal Content As String)
        ModWeiXin.Cnn = Cnn
        ModWeiXin.SendWeiXinText(CStr(Cnn.GetSingleValue("Select top 1 FAppID from t_weixin where FType=1")), 0, ToWXUserID, "", "", Content)
    End Sub
End Class
