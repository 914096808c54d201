' Stand-in for the host's Easy.Win.EasyFC (string helpers) and Easy.Win.EasyWhere (system variables).
Namespace Easy.Win
    Public Class EasyFC
        ' Doubles single quotes so a value stays inside a SQL string literal.
        Public Function SQLEncode(ByVal Value As String) As String
            Return Replace(Value & "", "'", "''")
        End Function

        ' The Index-th part (from 1) of Value split by Separator; "" past the last part.
        Public Function GetSubString(ByVal Value As String, ByVal Separator As String, ByVal Index As Integer) As String
            Dim parts() As String = Split(Value & "", Separator)
            If Index < 1 OrElse Index > parts.Length Then Return ""
            Return parts(Index - 1)
        End Function

        ' The number of parts of Value split by Separator.
        Public Function GetSubStringN(ByVal Value As String, ByVal Separator As String) As Integer
            Return Split(Value & "", Separator).Length
        End Function
    End Class
End Namespace

Namespace Easy.Win.EasyWhere
    Public Class EasyWhere
        ' The host's system variables; an unknown name gives "".
        Public Function GetSysVariableValue(ByVal Name As String) As String
            Select Case LCase(Name)
                Case "@date", "@today" : Return Format(Now, "yyyy-MM-dd")
                Case "@time" : Return Format(Now, "HH:mm:ss")
                Case "@now", "@datetime" : Return Format(Now, "yyyy-MM-dd HH:mm:ss")
                Case "@year" : Return CStr(Year(Now))
                Case "@month" : Return CStr(Month(Now))
                Case "@username" : Return Environment.UserName
                Case Else : Return ""
            End Select
        End Function
    End Class
End Namespace
