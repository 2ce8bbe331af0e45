' Exposes one corp's WeChat Work settings and API calls through an instance class that holds no
' state of its own. Every constructor, property and method reads or writes the shared fields of
' ModWeiXin, or forwards to ModWeiXin, ModUtil or ModSend. Setting CorpId, AgentID or Connection
' loads settings from the database into those shared fields: the corp row from t_weixin and, for
' an agent, the row from t_weixin_agent. Because the state is shared, two Util objects set to
' different corps overwrite each other, and every later call sees the last corp or agent that was
' set.
Imports Newtonsoft.Json
Imports Easy.Win
Imports System.Data.Common
Imports System.Web.HttpUtility

Public Class Util
    ''' <summary>
    ''' Leaves all shared settings as they are, so a new instance sees the corp, agent and token set
    ''' by any earlier one.
    ''' </summary>
    Public Sub New()
    End Sub

    ''' <summary>
    ''' Writes the field directly. Unlike the CorpId property, it loads nothing from the database
    ''' and keeps the current token only while the corp (and agent) stay the same.
    ''' </summary>
    Public Sub New(ByVal CorpId As String)
        If ModWeiXin.m_AppId <> CorpId Then ModWeiXin.AccessToken = ""
        ModWeiXin.m_AppId = CorpId
    End Sub

    ''' <summary>
    ''' Clears the cached token when either the corp or the agent differs. For example, moving from
    ''' agent 5 to agent 6 of the same corp also drops the token.
    ''' </summary>
    Public Sub New(ByVal CorpId As String, ByVal AgentID As Integer)
        If ModWeiXin.m_AppId <> CorpId OrElse ModWeiXin.m_AgentID <> AgentID Then ModWeiXin.AccessToken = ""
        ModWeiXin.m_AppId = CorpId
        ModWeiXin.m_AgentID = AgentID
    End Sub

    ''' <summary>
    ''' Only the corp is compared here. The agent ID stays whatever an earlier call set, and
    ''' DirectSend is overwritten in every case.
    ''' </summary>
    Public Sub New(ByVal CorpId As String, ByVal DirectSend As Boolean)
        If ModWeiXin.m_AppId <> CorpId Then ModWeiXin.AccessToken = ""
        ModWeiXin.m_AppId = CorpId
        ModWeiXin.DirectSend = DirectSend
    End Sub

    Public Sub New(ByVal CorpId As String, ByVal AgentID As Integer, ByVal DirectSend As Boolean)
        If ModWeiXin.m_AppId <> CorpId OrElse ModWeiXin.m_AgentID <> AgentID Then ModWeiXin.AccessToken = ""
        ModWeiXin.m_AppId = CorpId
        ModWeiXin.m_AgentID = AgentID
        ModWeiXin.DirectSend = DirectSend
    End Sub


#Region "属性"
    Public Property CorpId() As String
        Get
            Return ModWeiXin.m_AppId
        End Get
        Set(ByVal Value As String)
            ' Nothing happens when the same corp is assigned again, so the cached token survives a
            ' repeated set.
            If ModWeiXin.m_AppId <> Value Then
                ModWeiXin.m_AppId = Value
                If Not ModWeiXin.m_Connection Is Nothing Then
                    ' The corp row is looked up by FType=1 and the app ID, with single quotes
                    ' doubled. If no row is found, the previous secret, expiry and sender values
                    ' stay in place.
                    Dim dtrTmp As DataRow = ModWeiXin.m_Connection.GetSingleRow("Select * from t_weixin where FType=1 And FAppID='" & Replace(ModWeiXin.m_AppId, "'", "''") & "'")
                    If Not dtrTmp Is Nothing Then
                        ' A null column gives "" or 0. Should a read fail, the empty Catch keeps
                        ' the fields already assigned and skips the rest.
                        Try
                            ModWeiXin.AccessToken = CStr(EasyFC.IsNull(dtrTmp.Item("FAccessToken"), ""))
                            ModWeiXin.m_AppSecret = CStr(EasyFC.IsNull(dtrTmp.Item("FAppSecret"), ""))
                            ModWeiXin.ExpiresIn = CInt(EasyFC.IsNull(dtrTmp.Item("FExpiresIn"), 0))
                            ModWeiXin.AccessToken_Time = EasyFC.IsNull(dtrTmp.Item("FAccessToken_Time"), Nothing, "", False)
                            ModWeiXin.SenderAgent = CStr(EasyFC.IsNull(dtrTmp.Item("FSenderAgent"), ""))
                        Catch ex As Exception

                        End Try

                    End If
                End If
                ' Runs after the load whether or not it succeeded. After a change, the token and
                ' JS-SDK signature always end empty and a token read above is not kept; only the
                ' secret, expiry, token time and sender agent survive from the row.
                ModWeiXin.AccessToken = ""
                ModWeiXin.jsapi_signature = ""

            End If
        End Set
    End Property

    Public Property AgentID() As Integer
        Get
            Return ModWeiXin.m_AgentID
        End Get
        Set(ByVal Value As Integer)
            ' Same guard as CorpId: assigning the current agent again does nothing.
            If ModWeiXin.m_AgentID <> Value Then
                ModWeiXin.m_AgentID = Value
                If Not ModWeiXin.m_Connection Is Nothing Then
                    ' A failing query or read lands in the empty Catch. Fields assigned before the
                    ' failure keep their new values, and the remaining ones are skipped.
                    Try
                        Dim dtrTmp As DataRow = ModWeiXin.m_Connection.GetSingleRow("Select * from t_weixin where FType=1 And FAppID='" & Replace(ModWeiXin.m_AppId, "'", "''") & "'")
                        If Not dtrTmp Is Nothing Then
                            ModWeiXin.AccessToken = CStr(EasyFC.IsNull(dtrTmp.Item("FAccessToken"), ""))
                            ModWeiXin.m_AppSecret = CStr(EasyFC.IsNull(dtrTmp.Item("FAppSecret"), ""))
                            ModWeiXin.ExpiresIn = CInt(EasyFC.IsNull(dtrTmp.Item("FExpiresIn"), 0))
                            ModWeiXin.AccessToken_Time = EasyFC.IsNull(dtrTmp.Item("FAccessToken_Time"), Nothing, "", False)
                            ModWeiXin.SenderAgent = CStr(EasyFC.IsNull(dtrTmp.Item("FSenderAgent"), ""))
                        End If
                        ' The agent row is read second, so its token, secret and expiry override
                        ' the corp row's, and it also supplies the jsapi ticket. For example, with
                        ' both rows present, corp A with agent 7 ends up with agent 7's secret.
                        dtrTmp = ModWeiXin.m_Connection.GetSingleRow("Select * from t_weixin_agent where FAppID='" & Replace(ModWeiXin.m_AppId, "'", "''") & "' And FAgentID=" & ModWeiXin.m_AgentID)
                        If Not dtrTmp Is Nothing Then
                            ModWeiXin.AccessToken = CStr(EasyFC.IsNull(dtrTmp.Item("FAccessToken"), ""))
                            ModWeiXin.m_AppSecret = CStr(EasyFC.IsNull(dtrTmp.Item("FAppSecret"), ""))
                            ModWeiXin.ExpiresIn = CInt(EasyFC.IsNull(dtrTmp.Item("FExpiresIn"), 0))
                            ModWeiXin.AccessToken_Time = EasyFC.IsNull(dtrTmp.Item("FAccessToken_Time"), Nothing, "", False)
                            ModWeiXin.jsapi_ticket = CStr(EasyFC.IsNull(dtrTmp.Item("Fjsapi_ticket"), ""))
                            ModWeiXin.jsapi_ticket_ExpiresIn = CInt(EasyFC.IsNull(dtrTmp.Item("Fjsapi_ExpiresIn"), 0))
                            ModWeiXin.jsapi_ticket_Time = EasyFC.IsNull(dtrTmp.Item("Fjsapi_Time"), Nothing, "", False)
                        End If


                    Catch ex As Exception

                    End Try

                End If
                ' As in CorpId, the token and signature are emptied after the load. The jsapi
                ' ticket, expiry and time read from the agent row are kept.
                ModWeiXin.AccessToken = ""
                ModWeiXin.jsapi_signature = ""
            End If
        End Set
    End Property


    Public Property CorpSecret() As String
        Get
            Return ModWeiXin.m_AppSecret
        End Get
        Set(ByVal Value As String)
            ' Written straight to the shared field, with no change check and no token reset.
            ModWeiXin.m_AppSecret = Value
        End Set
    End Property

    Public Property Connection() As EasyDBConnection
        Get
            Return ModWeiXin.m_Connection
        End Get
        Set(ByVal Value As EasyDBConnection)
            ' The connection is stored even when the load below is skipped.
            ModWeiXin.m_Connection = Value
            ' Loading runs only while no token is cached. Setting the connection after a
            ' constructor or setter has emptied the token therefore loads the rows, while a cached
            ' token blocks any reload.
            If Not ModWeiXin.m_Connection Is Nothing AndAlso ModWeiXin.AccessToken = "" Then
                Try
                    ' With no corp set, the first FType=1 row is taken and its FAppId becomes the
                    ' current corp. With a corp set, the query picks that corp's row.
                    Dim dtrTmp As DataRow = ModWeiXin.m_Connection.GetSingleRow("Select top 1 * from t_weixin where FType=1" & IIf(ModWeiXin.m_AppId = "", "", " And FAppID='" & Replace(ModWeiXin.m_AppId, "'", "''") & "'"))
                    If Not dtrTmp Is Nothing Then
                        ModWeiXin.AccessToken = CStr(EasyFC.IsNull(dtrTmp.Item("FAccessToken"), ""))
                        ' Unlike the other columns, this one has no null default. A null app ID
                        ' fails the cast, and the empty Catch then skips the agent lookup, while
                        ' the token read just above stays assigned.
                        ModWeiXin.m_AppId = CStr(dtrTmp.Item("FAppId"))
                        ModWeiXin.m_AppSecret = CStr(EasyFC.IsNull(dtrTmp.Item("FAppSecret"), ""))
                        ModWeiXin.AccessToken_Time = EasyFC.IsNull(dtrTmp.Item("FAccessToken_Time"), Nothing, "", False)
                        ModWeiXin.ExpiresIn = CInt(EasyFC.IsNull(dtrTmp.Item("FExpiresIn"), 0))
                        ModWeiXin.SenderAgent = CStr(EasyFC.IsNull(dtrTmp.Item("FSenderAgent"), ""))
                    End If
                    ' The agent lookup runs only for a positive agent ID; with agent 0 the corp
                    ' row's values stand.
                    If ModWeiXin.m_AgentID > 0 Then
                        dtrTmp = ModWeiXin.m_Connection.GetSingleRow("Select * from t_weixin_agent where FAppID='" & Replace(ModWeiXin.m_AppId, "'", "''") & "' And FAgentID=" & ModWeiXin.m_AgentID)
                        If Not dtrTmp Is Nothing Then
                            ModWeiXin.AccessToken = CStr(EasyFC.IsNull(dtrTmp.Item("FAccessToken"), ""))
                            ModWeiXin.m_AppSecret = CStr(EasyFC.IsNull(dtrTmp.Item("FAppSecret"), ""))
                            ModWeiXin.ExpiresIn = CInt(EasyFC.IsNull(dtrTmp.Item("FExpiresIn"), 0))
                            ModWeiXin.AccessToken_Time = EasyFC.IsNull(dtrTmp.Item("FAccessToken_Time"), Nothing, "", False)
                            ModWeiXin.jsapi_ticket = CStr(EasyFC.IsNull(dtrTmp.Item("Fjsapi_ticket"), ""))
                            ModWeiXin.jsapi_ticket_ExpiresIn = CInt(EasyFC.IsNull(dtrTmp.Item("Fjsapi_ExpiresIn"), 0))
                            ModWeiXin.jsapi_ticket_Time = EasyFC.IsNull(dtrTmp.Item("Fjsapi_Time"), Nothing, "", False)
                        End If
                    End If
                Catch ex As Exception

                End Try

            End If
        End Set
    End Property

    ''' <summary>
    ''' 是否直接调用接口发送消息
    ''' </summary>
    Public Property DirectSend() As Boolean
        Get
            Return ModWeiXin.DirectSend
        End Get
        Set(ByVal Value As Boolean)
            ModWeiXin.DirectSend = Value
        End Set
    End Property


    Public Function GetAccessToken() As String
        ' The result is whatever the shared AccessToken holds after the module call. This method
        ' adds no check of its own and cannot tell an empty token from a fetched one.
        ModWeiXin.GetAccessToken()
        Return AccessToken
    End Function

    ''' <summary>
    ''' Read-only here; it changes only through the module, the constructors and the setters above.
    ''' </summary>
    Public ReadOnly Property AccessToken() As String
        Get
            Return ModWeiXin.AccessToken
        End Get
    End Property

    Public ReadOnly Property AppSecret() As String
        Get
            Return ModWeiXin.m_AppSecret
        End Get
    End Property

    Public ReadOnly Property ExpiresIn() As Integer
        Get
            Return ModWeiXin.ExpiresIn
        End Get
    End Property


#End Region


    ''' <summary>
    ''' Has no return value. The jsapi_ properties below only read shared module fields, and both
    ''' the CorpId and AgentID setters empty jsapi_signature.
    ''' </summary>
    Sub GetJsSdkSign(ByVal url As String)
        ModWeiXin.GetJsSdkSign(url)
    End Sub

    Public ReadOnly Property jsapi_noncestr() As String
        Get
            Return ModWeiXin.jsapi_noncestr
        End Get
    End Property

    Public ReadOnly Property jsapi_timestamp() As Integer
        Get
            Return ModWeiXin.jsapi_timestamp
        End Get
    End Property

    Public ReadOnly Property jsapi_signature() As String
        Get
            Return ModWeiXin.jsapi_signature
        End Get
    End Property


    ''' <summary>
    ''' A pass-through, as is ConvertIntDateTime below; the conversion itself is done in the module.
    ''' </summary>
    Public Function ConvertDateTimeInt(ByVal time As DateTime) As Integer
        Return ModWeiXin.ConvertDateTimeInt(time)
    End Function


    '  <summary>
    '  将unix时间戳转换为datetime类型时间
    '  </summary>
    '  <param name="unixtime">unix时间戳</param>
    Public Function ConvertIntDateTime(ByVal unixtime As Integer) As DateTime
        Return ModWeiXin.ConvertIntDateTime(unixtime)
    End Function

    ''' <summary>
    ''' 创建菜单
    ''' </summary>
    Public Shared Function CreateMenu(ByVal Menus As MenuCollection, ByVal AgentID As Integer) As Boolean
        ' Shared, so it needs no instance. The agent is passed in by the caller rather than read
        ' from the shared AgentID.
        Return ModUtil.CreateMenu(Menus, AgentID)
    End Function

    Public Function UploadMedia(ByVal FileName As String, ByVal Type As String) As String
        Return ModWeiXin.UploadMedia(FileName, Type)
    End Function

    ''' <summary>
    ''' Two overloads: this one writes the media to SaveFileName, the one below returns its bytes.
    ''' </summary>
    Public Sub DownloadMedia(ByVal MediaID As String, ByVal SaveFileName As String)
        ModWeiXin.DownloadMedia(MediaID, SaveFileName)
    End Sub

    Public Function DownloadMedia(ByVal MediaID As String) As Byte()
        Return ModWeiXin.DownloadMedia(MediaID)
    End Function

    ''' <summary>
    ''' This and the user, group and tag calls below pass only their arguments. The instance holds
    ''' no fields, so which corp they act on is settled entirely by the shared module state.
    ''' </summary>
    Public Function GetUserInfo(ByVal UserID As String) As UserInfo
        Return ModUtil.GetUserInfo(UserID)
    End Function

    Public Function GetUsers() As UserInfo()
        Return ModUtil.GetUsers()
    End Function

    Public Function CreateUser(ByVal UserInfo As UserInfo) As Boolean
        Return ModUtil.CreateUser(UserInfo)
    End Function


    Public Function DeleteUser(ByVal UserID As String) As Boolean
        Return ModUtil.DeleteUser(UserID)
    End Function

    Public Function UpdateUser(ByVal UserInfo As UserInfo) As Boolean
        Return ModUtil.UpdateUser(UserInfo)
    End Function


    Public Function GetUserGroup() As GroupInfo()
        Return ModUtil.GetUserGroup()
    End Function

    Public Function CreateUserGroup(ByVal ParentID As Integer, ByVal GroupName As String, ByVal Order As Integer) As Integer
        Return ModUtil.CreateUserGroup(ParentID, GroupName, Order)
    End Function

    Public Function ChangeGroupName(ByVal GroupID As Integer, ByVal NewName As String, ByVal ParentID As Integer, ByVal Order As Integer) As Boolean
        Return ModUtil.ChangeGroupName(GroupID, NewName, ParentID, Order)
    End Function

    Public Function DeleteUserGroup(ByVal GroupID As Integer) As Boolean
        Return ModUtil.DeleteUserGroup(GroupID)
    End Function


    Public Function GetTags() As TagInfo()
        Return ModUtil.GetTags()
    End Function


    ''' <summary> 
    ''' 构建发送消息
    ''' </summary> 
    Function BuildSendMsg(ByVal SendMsg As String, ByVal UserID As String, ByVal Para As String) As SendBaseMessage
        ' Both builders hand their three strings to the module unchanged and return its message
        ' object as is.
        Return ModWeiXin.BuildSendMsg(SendMsg, UserID, Para)
    End Function

    Function BuildRespMsg(ByVal RespMsg As String, ByVal UserID As String, ByVal Para As String) As ResponseBaseMessage
        Return ModWeiXin.BuildRespMsg(RespMsg, UserID, Para)
    End Function

    ''' <summary>
    ''' Sent through ModSend rather than ModWeiXin; the DirectSend flag this class sets is also a
    ''' shared module field.
    ''' </summary>
    Sub SendMessage(ByVal SendMsg As SendBaseMessage)
        ModSend.SendMessage(SendMsg)
    End Sub

    Sub SetUrlWithCode(ByVal redirect_uri As String, ByVal state As String)
        ModUtil.SetUrlWithCode(redirect_uri, state)
    End Sub


    ''' <summary>
    ''' This and AuthSucc return the module's string unchanged, with no handling of an empty code or
    ''' user ID here.
    ''' </summary>
    Function GetUserIDByCode(ByVal code As String) As String
        Return ModUtil.GetUserIDByCode(code)
    End Function


    Function AuthSucc(ByVal userid As String) As String
        Return ModUtil.AuthSucc(userid)
    End Function

End Class
