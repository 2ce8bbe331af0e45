''' <summary>
''' 企业微信接口地址：环境变量 QyWeiXinApiBase，或程序 .config 的 appSettings 键 QyWeiXinApiBase；
''' 都没有时为正式地址 https://qyapi.weixin.qq.com。
''' </summary>
Module ModApi
    Public ReadOnly Property ApiBase() As String
        Get
            Dim s As String = Environment.GetEnvironmentVariable("QyWeiXinApiBase")
            If s = "" Then s = System.Configuration.ConfigurationManager.AppSettings("QyWeiXinApiBase")
            If s = "" Then s = "https://qyapi.weixin.qq.com"
            Return s.TrimEnd("/"c)
        End Get
    End Property
End Module
