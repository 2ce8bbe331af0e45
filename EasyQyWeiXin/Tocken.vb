''' <summary>gettoken 的返回（GetAccessToken 反序列化）</summary>
Friend Class Tocken
    ''' <summary>
    ''' Field names must match the JSON keys they are deserialized from, so renaming one leaves it
    ''' unset.
    ''' </summary>
    Public errcode As Integer
    Public access_token As String
    Public expires_in As Integer
End Class

''' <summary>get_jsapi_ticket 的返回（GetJsSdkSign 反序列化）</summary>
Friend Class jsapi_ticket
    ''' <summary>
    ''' Same rule as Tocken: each field keeps the name of its JSON key.
    ''' </summary>
    Public errcode As Integer
    Public ticket As String
    Public expires_in As Integer
End Class
