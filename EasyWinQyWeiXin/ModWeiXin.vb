Option Strict Off
Option Explicit On

Imports Easy.QyWeiXin
Imports Easy.Win.DB
Imports Easy.Win
Imports Easy.Win.EasyBill
Imports EasyGrid = Easy.Win.EasyGrid
Imports Easy.Win.OA
Imports Easy.Win.EasyBase
Module ModWeiXin
    '全局变量
    Public Cnn As EasyDBConnection
    ''' <summary>
    ''' Current user's ID; the direct-send branch of both SendWeiXinMsg overloads passes it as text
    ''' to BuildSendMsg when building the outgoing message.
    ''' </summary>
    Public UserID As Integer
    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere
    Public EasyFc As New EasyFC
    ''' <summary>
    ''' The WithEvents field BillEvent reads this object's EventHandler during module
    ''' initialization. Module fields are initialized in declaration order, so this declaration must
    ''' stay above BillEvent.
    ''' </summary>
    Public EasyBill As New Easy.Win.EasyBill.EasyBill
    ''' <summary>
    ''' Read by the BaseEvent initializer below, so it must stay declared above that field.
    ''' </summary>
    Public EasyBase As New Easy.Win.EasyBase.EasyBase
    ''' <summary>
    ''' Read by the OAEvent initializer below. The AfterExamineSubmit handler also calls it to get
    ''' the reference organization for an examine step.
    ''' </summary>
    Public EasyOA As New Easy.Win.OA.EasyOA

    ''' <summary>
    ''' Shared scratch value that each send routine overwrites from t_weixin before it branches.
    ''' When it equals "service", messages are written to the t_WeiXin_New queue table instead of
    ''' being sent directly through Easy.QyWeiXin.Util.
    ''' </summary>
    Private SenderAgent As String
    ''' <summary>
    ''' Binding the bill module's event handler here is what lets the Handles BillEvent.* clauses
    ''' below receive save, check, uncheck and command events.
    ''' </summary>
    Private WithEvents BillEvent As Easy.Win.EasyBill.EventHandler = EasyBill.EventHandler
    ''' <summary>
    ''' Source of the AfterExaminePass, AfterExamineReturn and AfterExamineSubmit events handled in
    ''' the OA region.
    ''' </summary>
    Private WithEvents OAEvent As Easy.Win.OA.EventHandler = EasyOA.EventHandler
    ''' <summary>
    ''' Source of the base-module events handled at the end of the module.
    ''' </summary>
    Private WithEvents BaseEvent As Easy.Win.EasyBase.EventHandler = EasyBase.EventHandler
    ''' <summary>
    ''' Every send routine takes its own AppID parameter, which shadows this field inside that
    ''' routine.
    ''' </summary>
    Public AppID As String
    Public BoundClass As String
#Region "微信发送程序"

    '发送消息

    Private Sub SendMsgText(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal Msg As String)
        ' Selects the sender mode of the type-1 t_weixin row for this AppID. The mode is read on
        ' every call, so a configuration change takes effect on the next message.
        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & AppID & "'")
        If SenderAgent = "service" Then
            ' A queued row with the same app, agent, user-type 0, recipient and content suppresses
            ' the insert. Repeated identical calls therefore leave only one pending message until
            ' the queue row is removed.
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & AppID & "' And FAgentID=" & AgentID & " And FToWXUserType=0 And " & _
                                  "FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='" & EasyFC.SQLEncode(Msg) & "'") = 0 Then
                '微信消息信息

                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FContent,FSchemeID,FSrcModule,FCreateTime)" & _
                "Values(newid(),'" & AppID & "'," & AgentID & ",0,'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(Msg) & "','','',getdate())")
            End If
        Else
            ' Direct path. A plain text message is built and handed straight to the Util for this
            ' app and agent, with no queue row and no duplicate check.
            Dim aWXUtil As New Easy.QyWeiXin.Util(AppID, AgentID)
            Dim aWXMsg As New SendTextMessage
            aWXMsg.touser = ToWXUserID
            aWXMsg.agentid = CStr(AgentID)
            aWXMsg.text.content = Msg
            aWXUtil.SendMessage(aWXMsg)
            aWXMsg = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sends to a single user (recipient type 0). The message body comes from BuildSendMsg, not
    ''' from a plain text message, so Msg is whatever format BuildSendMsg accepts.
    ''' </summary>
    Public Sub SendWeiXinMsg(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Msg As String)
        Dim aWXMsg As Easy.QyWeiXin.SendBaseMessage
        ' An empty recipient or empty content returns before any database access. SendWeiXin
        ' relies on this to drop empty entries produced by splitting "a,,b" or a trailing comma.
        If ToWXUserID = "" Then Exit Sub '发送人微信号为空，则不发微信
        If Msg = "" Then Exit Sub '发送内容为空，则不发微信

        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & AppID & "'")
        If SenderAgent = "service" Then
            ' Duplicate suppression as in SendMsgText, but the queued row also records the display
            ' name and organization.
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & AppID & "' And FAgentID=" & AgentID & " And FToWXUserType=0 And " & _
                                  "FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='" & EasyFC.SQLEncode(Msg) & "'") = 0 Then
                '微信消息信息

                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FSrcModule,FCreateTime)" & _
                "Values(newid(),'" & AppID & "'," & AgentID & ",0,'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','" & EasyFC.SQLEncode(Msg) & "','','',getdate())")
            End If
        Else
            Dim aWXUtil As New Easy.QyWeiXin.Util(AppID, AgentID)
            ' The Util is given the shared connection before BuildSendMsg is called. The shared
            ' UserID is passed as text, and the recipient and agent are overwritten after the
            ' build.
            aWXUtil.Connection = Cnn
            aWXMsg = aWXUtil.BuildSendMsg(Msg, CStr(UserID), "")
            aWXMsg.agentid = CStr(AgentID)
            aWXMsg.touser = ToWXUserID
            aWXUtil.SendMessage(aWXMsg)
            aWXUtil = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Typed overload. ToWXUserType 0 addresses a user, 1 a party, 2 a tag and 3 everyone, and the
    ''' queue row stores the type so the dispatcher can tell them apart.
    ''' </summary>
    Public Sub SendWeiXinMsg(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserType As Int16, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Msg As String)
        Dim aWXMsg As Easy.QyWeiXin.SendBaseMessage
        If ToWXUserID = "" Then Exit Sub '发送人微信号为空，则不发微信
        If Msg = "" Then Exit Sub '发送内容为空，则不发微信

        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & AppID & "'")
        If SenderAgent = "service" Then
            ' The type is part of the duplicate key, so the same content to party "5" and to user
            ' "5" are both queued.
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & AppID & "' And FAgentID=" & AgentID & " And FToWXUserType=" & ToWXUserType & " And " & _
                                  "FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='" & EasyFC.SQLEncode(Msg) & "'") = 0 Then
                '微信消息信息

                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FSrcModule,FCreateTime)" & _
                "Values(newid(),'" & AppID & "'," & AgentID & "," & ToWXUserType & ",'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','" & EasyFC.SQLEncode(Msg) & "','','',getdate())")
            End If
        Else
            Dim aWXUtil As New Easy.QyWeiXin.Util(AppID, AgentID)
            aWXUtil.Connection = Cnn
            aWXMsg = aWXUtil.BuildSendMsg(Msg, CStr(UserID), "")
            aWXMsg.agentid = CStr(AgentID)
            ' Any type outside 0 to 3 matches no case and leaves every recipient field unset
            ' before SendMessage is called. Type 3 ignores ToWXUserID and uses the "@all"
            ' recipient.
            Select Case ToWXUserType
                Case 0
                    aWXMsg.touser = ToWXUserID
                Case 1
                    aWXMsg.toparty = ToWXUserID
                Case 2
                    aWXMsg.totag = ToWXUserID
                Case 3
                    aWXMsg.touser = "@all"
            End Select
            aWXUtil.SendMessage(aWXMsg)
            aWXUtil = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Plain-text variant. In the queue its content is stored with the "text:text:" prefix, and the
    ''' prefix appears in both the duplicate check and the insert so the two stay consistent.
    ''' </summary>
    Public Sub SendWeiXinText(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Content As String)
        If ToWXUserID = "" Then Exit Sub '发送人微信号为空，则不发微信
        If Content = "" Then Exit Sub '发送内容为空，则不发微信
        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & AppID & "'")
        If SenderAgent = "service" Then
            ' The prefixed value is compared, so a queued "text:text:hi" does not block a later
            ' SendWeiXinMsg("hi"), and the reverse also holds.
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & AppID & "' And FAgentID=" & AgentID & " And FToWXUserType=0 And " & _
                                  "FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='text:text:" & EasyFC.SQLEncode(Content) & "'") = 0 Then
                '微信消息信息

                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FSrcModule,FCreateTime)" & _
                "Values(newid(),'" & AppID & "'," & AgentID & ",0,'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','text:text:" & EasyFC.SQLEncode(Content) & "','','',getdate())")
            End If
        Else
            ' Direct path builds a SendTextMessage itself rather than calling BuildSendMsg, so
            ' Content goes out unchanged.
            Dim aWXUtil As New Easy.QyWeiXin.Util(AppID, AgentID)
            aWXUtil.Connection = Cnn
            Dim aWXMsg As New SendTextMessage
            aWXMsg.agentid = CStr(AgentID)
            aWXMsg.touser = ToWXUserID
            aWXMsg.text.content = Content
            aWXUtil.SendMessage(aWXMsg)
            aWXUtil = Nothing
        End If
    End Sub
    ''' <summary>
    ''' Typed plain-text variant. It combines the "text:text:" queue prefix with the same 0 to 3
    ''' recipient-type mapping as the typed SendWeiXinMsg.
    ''' </summary>
    Public Sub SendWeiXinText(ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserType As Int16, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Content As String)
        If ToWXUserID = "" Then Exit Sub '发送人微信号为空，则不发微信
        If Content = "" Then Exit Sub '发送内容为空，则不发微信
        SenderAgent = Cnn.GetSingleValue("Select FSenderAgent from t_weixin Where FType=1 And FAppID='" & AppID & "'")
        If SenderAgent = "service" Then
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & AppID & "' And FAgentID=" & AgentID & " And FToWXUserType=" & ToWXUserType & " And " & _
                                  "FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='text:text:" & EasyFC.SQLEncode(Content) & "'") = 0 Then
                '微信消息信息

                Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FSrcModule,FCreateTime)" & _
                "Values(newid(),'" & AppID & "'," & AgentID & "," & ToWXUserType & ",'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','text:text:" & EasyFC.SQLEncode(Content) & "','','',getdate())")
            End If
        Else
            Dim aWXUtil As New Easy.QyWeiXin.Util(AppID, AgentID)
            aWXUtil.Connection = Cnn
            Dim aWXMsg As New SendTextMessage
            aWXMsg.agentid = CStr(AgentID)
            ' Same mapping as the typed SendWeiXinMsg: 1 sets the party, 2 the tag, 3 sends to
            ' "@all", and any other value leaves no recipient.
            Select Case ToWXUserType
                Case 0
                    aWXMsg.touser = ToWXUserID
                Case 1
                    aWXMsg.toparty = ToWXUserID
                Case 2
                    aWXMsg.totag = ToWXUserID
                Case 3
                    aWXMsg.touser = "@all"
            End Select
            aWXMsg.text.content = Content
            aWXUtil.SendMessage(aWXMsg)
            aWXUtil = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Central dispatcher used by the scheme handlers. If ReplyProc is set and t_WeiXin_ReplyWait
    ''' holds a row for this app, agent, scheme and recipient string, the message is queued with its
    ''' process and reply-key data. Otherwise the comma-separated recipient list is fanned out to
    ''' the SendWeiXinMsg overloads.
    ''' </summary>
    Private Sub SendWeiXin(ByVal SchemeID As String, ByVal ReplyProc As Boolean, ByVal ProcItemID As Integer, ByVal ProcUserID As String, ByVal ReplyKeys As String, _
    ByVal SrcModule As String, ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal ToName As String, ByVal ToCorp As String, ByVal Content As String, Optional ByVal Prompt As Boolean = False)
        Dim J, D As Integer
        Dim ReplyReceivers(), Receivers() As String
        If ToWXUserID = "" Then Exit Sub
        If Content = "" Then Exit Sub
        If ReplyProc Then
            ' The whole ToWXUserID string is matched against FWXUserID, not each comma-separated
            ' entry. A list such as "a,b" only takes this branch if a row holds exactly "a,b".
            If Cnn.GetSingleValue("Select count(*) from t_WeiXin_ReplyWait Where FAppID='" & AppID & "' And FAgentID=" & AgentID & " And " & _
            "FSchemeID='" & SchemeID & "' And FWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "'") > 0 Then
                ' The reply-wait path always queues, whatever the sender mode in t_weixin, because
                ' only the queue row can carry FSchemeID, FProcItemID, FProcUserID and
                ' FDynReplyKeys.
                If Cnn.GetSingleValue("Select count(*) from t_WeiXin_New Where FAppID='" & AppID & "' And FAgentID=" & AgentID & " And FToWXUserType=0 And " & _
                                      "FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='" & EasyFC.SQLEncode(Content) & "'") = 0 Then
                    '微信消息信息
                    If Prompt Then
                        ' AndAlso keeps the confirmation dialog from appearing unless t_WeiXin_His
                        ' already holds the same scheme, recipient and content. Answering No
                        ' abandons the send, and Yes falls through to the insert.
                        If Cnn.GetSingleValue("Select count(*) from t_WeiXin_His Where FAppID='" & AppID & "' And FAgentID=" & AgentID & " And FSchemeID='" & SchemeID & "' And " & _
                                              "FToWXUserType=0 And FToWXUserID='" & EasyFC.SQLEncode(ToWXUserID) & "' And FContent='" & EasyFC.SQLEncode(Content) & "'") > 0 AndAlso _
                            MsgBox("该微信已发送，是否重新发送？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                    Cnn.Execute("Insert Into t_WeiXin_New(FMsgID,FAppID,FAgentID,FToWXUserType,FToWXUserID,FToName,FToCorp,FContent,FSchemeID,FProcItemID,FProcUserID,FDynReplyKeys,FSrcModule,FCreateTime)" & _
                    "Values(newid(),'" & AppID & "'," & AgentID & ",0,'" & EasyFC.SQLEncode(ToWXUserID) & "','" & EasyFC.SQLEncode(ToName) & "','" & EasyFC.SQLEncode(ToCorp) & "','" & EasyFC.SQLEncode(Content) & "','" & SchemeID & "'," & ProcItemID & ",'" & ProcUserID & "','" & EasyFC.SQLEncode(ReplyKeys) & "','" & SrcModule & "',getdate())")
                ElseIf Prompt Then
                    ' Shown only when prompting is on and an identical message is still pending in
                    ' t_WeiXin_New.
                    MsgBox("该微信已在待发送缓冲区！[如果微信长时间处于待发送缓冲区则请检查微信发送模块是否正常。]", MsgBoxStyle.Information, "提示")
                End If
            Else
                ' Each entry is routed by prefix, with the prefix test made on the lower-cased
                ' entry and the ID taken from the original. Example: "Party:3,tag:7,@all,zhang"
                ' becomes a type-1 call with "3", a type-2 call with "7", a type-3 call, and a
                ' plain user call with "zhang".
                ReplyReceivers = Split(ToWXUserID, ",", , CompareMethod.Binary)
                For J = 0 To ReplyReceivers.Length - 1
                    If Microsoft.VisualBasic.Left(LCase(ReplyReceivers(J)), 6) = "party:" Then
                        SendWeiXinMsg(AppID, AgentID, 1, Microsoft.VisualBasic.Mid(ReplyReceivers(J), 7), ToName, ToCorp, Content)
                    ElseIf Microsoft.VisualBasic.Left(LCase(ReplyReceivers(J)), 4) = "tag:" Then
                        SendWeiXinMsg(AppID, AgentID, 2, Microsoft.VisualBasic.Mid(ReplyReceivers(J), 5), ToName, ToCorp, Content)
                    Else
                        If LCase(ReplyReceivers(J)) = "@all" Then
                            SendWeiXinMsg(AppID, AgentID, 3, ReplyReceivers(J), ToName, ToCorp, Content)
                        Else
                            ' The untyped overload queues as user-type 0. Entries left empty by
                            ' the split are discarded by that overload's empty-recipient check.
                            SendWeiXinMsg(AppID, AgentID, ReplyReceivers(J), ToName, ToCorp, Content)
                        End If
                    End If
                Next
            End If
        Else
            ' Non-reply path. The fan-out is the same as in the reply branch above, without any
            ' t_WeiXin_ReplyWait lookup.
            Receivers = Split(ToWXUserID, ",", , CompareMethod.Binary)
            For D = 0 To Receivers.Length - 1 ''需要发送微信
                If Microsoft.VisualBasic.Left(LCase(Receivers(D)), 6) = "party:" Then
                    SendWeiXinMsg(AppID, AgentID, 1, Mid(Receivers(D), 7), ToName, ToCorp, Content)
                ElseIf Microsoft.VisualBasic.Left(LCase(Receivers(D)), 4) = "tag:" Then
                    SendWeiXinMsg(AppID, AgentID, 2, Mid(Receivers(D), 5), ToName, ToCorp, Content)
                Else
                    If LCase(Receivers(D)) = "@all" Then
                        SendWeiXinMsg(AppID, AgentID, 3, Receivers(D), ToName, ToCorp, Content)
                    Else
                        SendWeiXinMsg(AppID, AgentID, Receivers(D), ToName, ToCorp, Content)
                    End If
                End If
            Next
        End If
    End Sub
    '微信消息接收人，集合或SQL
    Private Sub SendWeiXin_SetNameCorp(ByVal SchemeID As String, ByVal ReplyProc As Boolean, ByVal ProcItemID As Integer, ByVal ProcUserID As String, ByVal ReplyKeys As String, _
   ByVal SrcModule As String, ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserID As String, ByVal ToNameSet As String, ByVal ToCorpSet As String, ByVal Content As String, Optional ByVal Prompt As Boolean = False)
        ' Resolves the name and organization before dispatching. Each value counts as SQL when its
        ' trimmed first seven characters, lower-cased, equal "select ", and then its first value
        ' becomes the text; any other value is used literally.
        Dim ToName, ToCorp As String
        ' The test needs the space after the keyword, so "SELECT name FROM ..." is run as a query
        ' while "select(" or a tab after the keyword is taken as literal text.
        If LCase(Microsoft.VisualBasic.Left(Trim(ToNameSet), 7)) <> "select " Then
            ToName = ToNameSet
        Else
            ToName = Cnn.GetSingleValue(ToNameSet)
        End If
        If LCase(Microsoft.VisualBasic.Left(Trim(ToCorpSet), 7)) <> "select " Then
            ToCorp = ToCorpSet
        Else
            ToCorp = Cnn.GetSingleValue(ToCorpSet)
        End If
        SendWeiXin(SchemeID, ReplyProc, ProcItemID, ProcUserID, ReplyKeys, SrcModule, AppID, AgentID, ToWXUserID, ToName, ToCorp, Content, Prompt)
    End Sub
    '微信消息接收人，集合或SQL
    Private Sub SendWeiXin_Set(ByVal SchemeID As String, ByVal ReplyProc As Boolean, ByVal ProcItemID As Integer, ByVal ProcUserID As String, ByVal ReplyKeys As String, _
   ByVal SrcModule As String, ByVal AppID As String, ByVal AgentID As Integer, ByVal ToWXUserIDSet As String, ByVal ToNameSet As String, ByVal ToCorpSet As String, ByVal Content As String, Optional ByVal Prompt As Boolean = False)
        ' Expands a receiver set. A literal value is passed through unchanged. A one-column query
        ' gives one recipient string per row, each with its own name and organization resolution.
        ' A query with two or more columns is read as key in column 0 and recipient in column 1,
        ' and name and organization are then looked up per key.
        Dim TmpDataTable As DataTable
        Dim UserDataRow, CorpDataRow As DataRow
        Dim UserIDDataTable, CorpDataTable As DataTable
        Dim ToName, ToCorp As String
        Dim TmpDataRow As DataRow
        If Microsoft.VisualBasic.LCase(Microsoft.VisualBasic.Left(Trim(ToWXUserIDSet), 7)) <> "select " Then
            SendWeiXin_SetNameCorp(SchemeID, ReplyProc, ProcItemID, ProcUserID, ReplyKeys, SrcModule, AppID, AgentID, ToWXUserIDSet, ToNameSet, ToCorpSet, Content, Prompt)
        Else
            TmpDataTable = Cnn.GetDataTable(ToWXUserIDSet) '单据接收
            ' One-column form: every row's value is sent separately, and ToNameSet and ToCorpSet
            ' are evaluated again for each row by SendWeiXin_SetNameCorp.
            If TmpDataTable.Columns.Count = 1 Then
                For Each TmpDataRow In TmpDataTable.Rows
                    SendWeiXin_SetNameCorp(SchemeID, ReplyProc, ProcItemID, ProcUserID, ReplyKeys, SrcModule, AppID, AgentID, TmpDataRow(0), ToNameSet, ToCorpSet, Content, Prompt)
                Next
            Else
                ' If the name query returns one column, its first row becomes a fixed name for all
                ' recipients. The table is then released and set to Nothing so the per-row lookup
                ' below is skipped. A multi-column result is kept and matched by key.
                If Microsoft.VisualBasic.LCase(Microsoft.VisualBasic.Left(Trim(ToNameSet), 7)) = "select " Then
                    UserIDDataTable = Cnn.GetDataTable(ToNameSet)
                    If UserIDDataTable.Columns.Count = 1 Then
                        ' An empty one-column result leaves ToName unassigned, so recipients get
                        ' no name.
                        If UserIDDataTable.Rows.Count > 0 Then
                            ToName = UserIDDataTable.Rows(0).Item(0)
                        End If
                        UserIDDataTable.Dispose()
                        UserIDDataTable = Nothing
                    End If
                Else
                    ToName = ToNameSet
                End If
                ' Same rule as for names: a one-column result gives a fixed organization, and a
                ' multi-column result is kept for matching on column 0.
                If Microsoft.VisualBasic.LCase(Microsoft.VisualBasic.Left(Trim(ToCorpSet), 7)) = "select " Then
                    CorpDataTable = Cnn.GetDataTable(ToCorpSet)
                    If CorpDataTable.Columns.Count = 1 Then
                        If CorpDataTable.Rows.Count > 0 Then
                            ToCorp = CorpDataTable.Rows(0).Item(0)
                        End If
                        CorpDataTable.Dispose()
                        CorpDataTable = Nothing
                    End If
                Else
                    ToCorp = ToCorpSet
                End If
                ' For each recipient row, the name and organization are reset to empty and then
                ' filled from the lookup row whose column 0 equals the recipient's key. If several
                ' lookup rows share a key, the last match wins. A key with no match sends an empty
                ' value.
                For Each TmpDataRow In TmpDataTable.Rows
                    If Not UserIDDataTable Is Nothing Then
                        ToName = ""
                        For Each UserDataRow In UserIDDataTable.Rows
                            ' Option Strict Off makes this a late-bound comparison, so the key
                            ' columns may differ in type and are compared by value.
                            If UserDataRow(0) = TmpDataRow(0) Then
                                ToName = UserDataRow(1)
                            End If
                        Next
                    End If
                    If Not CorpDataTable Is Nothing Then
                        ToCorp = ""
                        For Each CorpDataRow In CorpDataTable.Rows
                            If CorpDataRow(0) = TmpDataRow(0) Then
                                ToCorp = CorpDataRow(1)
                            End If
                        Next
                    End If
                    ' Column 1 of the receiver query is the recipient string, which may itself be
                    ' a comma list with party:, tag: or @all entries.
                    SendWeiXin(SchemeID, ReplyProc, ProcItemID, ProcUserID, ReplyKeys, SrcModule, AppID, AgentID, TmpDataRow(1), ToName, ToCorp, Content, Prompt)
                Next
                If Not UserIDDataTable Is Nothing Then
                    UserIDDataTable.Dispose()
                    UserIDDataTable = Nothing
                End If
                If Not CorpDataTable Is Nothing Then
                    CorpDataTable.Dispose()
                    CorpDataTable = Nothing
                End If
            End If
            TmpDataTable.Dispose()
            TmpDataTable = Nothing
        End If
    End Sub
#End Region

#Region "单据主模块事件"
    '格式化发送内容
    Private Function SetText(ByVal dw As Easy.Win.EasyBill.DataWindow, ByVal Text As String) As String
        ' Content formatting. Placeholders are replaced with raw values and nothing is escaped.
        Return SetText(dw, Text, False)
    End Function
    '格式化接收人，接收人为SQL时字段值按SQL值写入
    Private Function SetReceiverText(ByVal dw As Easy.Win.EasyBill.DataWindow, ByVal Text As String) As String
        ' Receiver formatting. When the scheme text is a query, substituted values are escaped or
        ' quoted so the text can be run through Cnn.
        Return SetText(dw, Text, Microsoft.VisualBasic.LCase(Microsoft.VisualBasic.Left(Trim(Text), 7)) = "select ")
    End Function
    ''' <summary>
    ''' Converts one substituted value. Non-SQL text is returned unchanged. Inside an open quote the
    ''' value is only escaped. Otherwise a number is written invariantly and anything else is
    ''' escaped and wrapped in apostrophes. Example: "1e3" gives 1000, and "1,5" is rejected by the
    ''' Float style and becomes '1,5'.
    ''' </summary>
    Private Function FieldText(ByVal Value As String, ByVal SqlText As Boolean, ByVal Quoted As Boolean) As String
        Dim Number As Decimal
        If Not SqlText Then Return Value
        If Quoted Then Return EasyFC.SQLEncode(Value)
        If Decimal.TryParse(Value, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture, Number) Then
            Return Number.ToString(Globalization.CultureInfo.InvariantCulture)
        End If
        Return "'" & EasyFC.SQLEncode(Value) & "'"
    End Function
    Private Function SetText(ByVal dw As Easy.Win.EasyBill.DataWindow, ByVal Text As String, ByVal SqlText As Boolean) As String
        Dim Quoted As Boolean
        Dim I As Integer
        Dim J As Integer
        Dim FieldName As String
        Dim ItemValue As String
        Dim TmpStr As String
        Dim Editor As Object
        Dim g As Easy.Win.EasyGrid
        Dim Row As Integer
        Dim CommaN As Integer
        Dim Comma As Integer
        Dim SubStr As String

        I = InStr(Text, "[", CompareMethod.Binary)
        Do While I > 0
            TmpStr = ""
            ' With no closing bracket after the current "[", the loop ends and the rest of Text is
            ' returned as it is.
            J = InStr(I + 1, Text, "]", CompareMethod.Binary)
            If J > 0 Then
                Do While Mid(Text, I + 1, 1) = "["
                    I = I + 1
                Loop
                FieldName = Mid(Text, I + 1, J - I - 1)
                ' Counts the apostrophes before the placeholder. An odd count means the
                ' placeholder sits inside a SQL string literal. Example: in "where a='[F]'" one
                ' apostrophe precedes it, so the value is only escaped; in "where a=[F]" it gets
                ' its own quotes or is left as a number.
                Quoted = SqlText AndAlso (Len(Left(Text, I - 1)) - Len(Replace(Left(Text, I - 1), "'", ""))) Mod 2 = 1
                If Left(FieldName, 1) = "@" Then
                    ' System-variable values are inserted without going through FieldText, so they
                    ' are not escaped even in SQL text.
                    TmpStr = EasyWhere.GetSysVariableValue(FieldName, True, EasyFC.FieldType.fvString)
                Else
                    If FieldName <> "" Then
                        Editor = dw.BaseItemEditor(FieldName)
                        If Not Editor Is Nothing Then
                            ItemValue = Editor.Value
                            TmpStr = FieldText(ItemValue, SqlText, Quoted)
                        Else
                            ' Grid references are tried only after header field lookup finds no
                            ' editor. The text before the first dot is the grid name.
                            Comma = InStr(FieldName, ".", CompareMethod.Binary)
                            If Comma > 0 Then
                                g = dw.Grid(Left(FieldName, Comma - 1))
                                If Not g Is Nothing Then
                                    SubStr = Mid(FieldName, Comma + 1)
                                    Row = 0
                                    Comma = InStr(SubStr, ".", CompareMethod.Binary)
                                    If Comma > 0 Then
                                        ' An optional middle segment gives the row index, read
                                        ' with Val. A value of 0, or any text Val reads as 0,
                                        ' selects all rows, so "Items.0.Qty" behaves like
                                        ' "Items.Qty".
                                        Row = Val(Left(SubStr, Comma - 1))
                                        SubStr = Mid(SubStr, Comma + 1)
                                    End If
                                    If Row = 0 Then ' 取所有行
                                        ' All-rows form joins the rows with a single space.
                                        For Row = 0 To g.Rows.Count - 1
                                            If Row > 0 Then
                                                TmpStr = TmpStr & " "
                                            End If
                                            ' The column part is split on "+". Each piece that
                                            ' names a column yields that row's cell, and any other
                                            ' piece is copied as literal text. Example:
                                            ' "Items.FName+:+FQty" over two rows gives "Bolt:5
                                            ' Nut:8".
                                            For CommaN = 1 To EasyFC.GetSubStringN(SubStr, "+")
                                                Comma = g.Cols.IndexOf(EasyFC.GetSubString(SubStr, "+", CommaN))
                                                If Comma >= 0 Then
                                                    TmpStr = TmpStr & FieldText(g.Item(Row, Comma) & "", SqlText, Quoted)
                                                Else
                                                    TmpStr = TmpStr & EasyFC.GetSubString(SubStr, "+", CommaN)
                                                End If
                                            Next
                                        Next
                                    Else
                                        For CommaN = 1 To EasyFC.GetSubStringN(SubStr, "+")
                                            Comma = g.Cols.IndexOf(EasyFC.GetSubString(SubStr, "+", CommaN))
                                            If Comma >= 0 Then
                                                TmpStr = TmpStr & FieldText(g.Item(Row, Comma) & "", SqlText, Quoted)
                                            Else
                                                TmpStr = TmpStr & EasyFC.GetSubString(SubStr, "+", CommaN)
                                            End If
                                        Next
                                    End If

                                Else
                                    TmpStr = "[" & FieldName & "]" '未找到字段定义，字段值格式不变
                                End If
                            Else
                                TmpStr = "[" & FieldName & "]" '未找到字段定义，字段值格式不变
                            End If
                        End If
                    End If
                End If
                ' The placeholder, including any brackets skipped at the start, is replaced by its
                ' value.
                Text = Left(Text, I - 1) & TmpStr & Mid(Text, J + 1)
            Else
                Exit Do '没有配对的]，其后不再有字段
            End If

            ' The search resumes after the inserted value, so brackets inside field values or
            ' unresolved placeholders are never expanded again.
            I = InStr(I + Len(TmpStr), Text, "[", CompareMethod.Binary)
        Loop
        Return Text
    End Function
    Private Sub BillEvent_AfterCheck(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CheckEventArgs) Handles BillEvent.AfterCheck
        ' Reads the check flag for this level from the bill's own table. A set flag means the
        ' level is now approved, and the "Check<n>" schemes fire; otherwise the action is treated
        ' as a return, and the "Return<n>" schemes fire.
        If Cnn.GetSingleValue("Select FCheck" & e.Level & " from " & e.DataWindow.UpdateTableName & " Where FBillID=" & e.BillID) Then
            ' Active schemes for this bill template and trigger, run in FIndex order.
            Dim SchemeDataTable As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & e.TemplateID & "' And FCreateWhen='Check" & e.Level & "' And FActive=1 Order By FIndex")
            For Each SchemeDataRow As DataRow In SchemeDataTable.Rows
                ' The bill ID becomes the process item. Process user and reply keys are left
                ' empty, and no prompt is shown.
                SendWeiXin_Set(SchemeDataRow("FSchemeID"), SchemeDataRow("FReplyProc"), e.BillID, "", "", "单据系统", SchemeDataRow("FAppID"), SchemeDataRow("FAgentID"), _
                               SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveWXUserID")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveName")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveCorp")), SetText(e.DataWindow, SchemeDataRow("FContent")))
            Next
            SchemeDataTable.Dispose()
            SchemeDataTable = Nothing
        Else
            Dim SchemeDataTable As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & e.TemplateID & "' And FCreateWhen='Return" & e.Level & "' And FActive=1 Order By FIndex")
            For Each SchemeDataRow As DataRow In SchemeDataTable.Rows
                SendWeiXin_Set(SchemeDataRow("FSchemeID"), SchemeDataRow("FReplyProc"), e.BillID, "", "", "单据系统", SchemeDataRow("FAppID"), SchemeDataRow("FAgentID"), _
                               SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveWXUserID")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveName")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveCorp")), SetText(e.DataWindow, SchemeDataRow("FContent")))
            Next
            SchemeDataTable.Dispose()
            SchemeDataTable = Nothing
        End If
    End Sub

    Private Sub BillEvent_AfterSave(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.AfterSaveEventArgs) Handles BillEvent.AfterSave
        ' Schemes with trigger "Save" run after every save of a bill with this template.
        Dim SchemeDataTable As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & e.TemplateID & "' And FCreateWhen='Save' And FActive=1 Order By FIndex")
        For Each SchemeDataRow As DataRow In SchemeDataTable.Rows
            SendWeiXin_Set(SchemeDataRow("FSchemeID"), SchemeDataRow("FReplyProc"), e.BillID, "", "", "单据系统", SchemeDataRow("FAppID"), SchemeDataRow("FAgentID"), _
                           SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveWXUserID")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveName")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveCorp")), SetText(e.DataWindow, SchemeDataRow("FContent")))
        Next
        SchemeDataTable.Dispose()
        SchemeDataTable = Nothing
    End Sub

    Private Sub BillEvent_AfterUnCheck(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CheckEventArgs) Handles BillEvent.AfterUnCheck
        ' The uncheck trigger name carries the level, for example "UnCheck2".
        Dim SchemeDataTable As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & e.TemplateID & "' And FCreateWhen='UnCheck" & e.Level & "' And FActive=1 Order By FIndex")
        For Each SchemeDataRow As DataRow In SchemeDataTable.Rows
            SendWeiXin_Set(SchemeDataRow("FSchemeID"), SchemeDataRow("FReplyProc"), e.BillID, "", "", "单据系统", SchemeDataRow("FAppID"), SchemeDataRow("FAgentID"), _
                           SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveWXUserID")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveName")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveCorp")), SetText(e.DataWindow, SchemeDataRow("FContent")))
        Next
        SchemeDataTable.Dispose()
        SchemeDataTable = Nothing
    End Sub

    Private Sub BillEvent_CommandClick(ByVal sender As Object, ByVal e As Easy.Win.EasyBill.EventHandler.CommandClickEventArgs) Handles BillEvent.CommandClick
        ' Schemes must match both the trigger and the clicked command name. This is the only bill
        ' trigger that passes Prompt=True, so the user may see the duplicate and already-pending
        ' dialogs.
        Dim SchemeDataTable As DataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & e.TemplateID & "' And FCreateWhen='CommandClick' And FCommandName='" & e.CommandName & "' And FActive=1 Order By FIndex")
        For Each SchemeDataRow As DataRow In SchemeDataTable.Rows
            SendWeiXin_Set(SchemeDataRow("FSchemeID"), SchemeDataRow("FReplyProc"), e.BillID, "", "", "单据系统", SchemeDataRow("FAppID"), SchemeDataRow("FAgentID"), _
                           SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveWXUserID")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveName")), SetReceiverText(e.DataWindow, SchemeDataRow("FReceiveCorp")), SetText(e.DataWindow, SchemeDataRow("FContent")), True)
        Next
        SchemeDataTable.Dispose()
        SchemeDataTable = Nothing
    End Sub
#End Region
#Region "OA模块事件"

    Private Sub OAEvent_AfterExaminePass(ByVal sender As Object, ByVal e As Easy.Win.OA.EventHandler.ExaminePassEventArgs) Handles OAEvent.AfterExaminePass
        Dim ReceiveEmpID As Integer
        Dim ReceiveUserID As Integer
        Dim SchemeDataRow As DataRow
        Dim SchemeDataTable As DataTable
        SchemeDataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & e.QueryID & "' And FCreateWhen='OAExamineFinal' And FActive=1 Order By FIndex")
        If SchemeDataTable.Rows.Count > 0 Then
            '发给审核人，根据发起人微信号。
            ReceiveUserID = CInt(Mid(e.FromID, InStr(e.FromID, "U", CompareMethod.Binary) + 1))
            ' The sender's employee ID replaces "@OA_ReceiveEmpID" in every scheme field before
            ' placeholder expansion. It can therefore appear inside receiver queries and is not
            ' escaped by FieldText.
            ReceiveEmpID = CInt(Cnn.GetSingleValue("Select FEmpID from t_User Where FID=" & ReceiveUserID))

            For Each SchemeDataRow In SchemeDataTable.Rows
                SendWeiXin_Set(SchemeDataRow("FSchemeID"), SchemeDataRow("FReplyProc"), e.DataForm.CurBillID, "", "", "单据系统", SchemeDataRow("FAppID"), SchemeDataRow("FAgentID"), _
                           SetReceiverText(e.DataForm, Replace(SchemeDataRow("FReceiveWXUserID"), "@OA_ReceiveEmpID", ReceiveEmpID)), SetReceiverText(e.DataForm, Replace(SchemeDataRow("FReceiveName"), "@OA_ReceiveEmpID", ReceiveEmpID)), SetReceiverText(e.DataForm, Replace(SchemeDataRow("FReceiveCorp"), "@OA_ReceiveEmpID", ReceiveEmpID)), SetText(e.DataForm, Replace(SchemeDataRow("FContent"), "@OA_ReceiveEmpID", ReceiveEmpID)))
            Next

        End If
        SchemeDataTable.Dispose()
        SchemeDataTable = Nothing
    End Sub

    Private Sub OAEvent_AfterExamineReturn(ByVal sender As Object, ByVal e As Easy.Win.OA.EventHandler.ExamineReturnEventArgs) Handles OAEvent.AfterExamineReturn
        Dim ReceiveEmpID As Integer
        Dim ReceiveUserID As Integer
        Dim SchemeDataRow As DataRow
        Dim SchemeDataTable As DataTable
        ' Same flow as the pass handler, but for schemes with the "OAExamineReturn" trigger.
        SchemeDataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & e.QueryID & "' And FCreateWhen='OAExamineReturn' And FActive=1 Order By FIndex")
        If SchemeDataTable.Rows.Count > 0 Then
            '发给审核人，根据发起人微信号。
            ReceiveUserID = CInt(Mid(e.FromID, InStr(e.FromID, "U", CompareMethod.Binary) + 1))
            ReceiveEmpID = CInt(Cnn.GetSingleValue("Select FEmpID from t_User Where FID=" & ReceiveUserID))

            For Each SchemeDataRow In SchemeDataTable.Rows
                SendWeiXin_Set(SchemeDataRow("FSchemeID"), SchemeDataRow("FReplyProc"), e.DataForm.CurBillID, "", "", "单据系统", SchemeDataRow("FAppID"), SchemeDataRow("FAgentID"), _
                           SetReceiverText(e.DataForm, Replace(SchemeDataRow("FReceiveWXUserID"), "@OA_ReceiveEmpID", ReceiveEmpID)), SetReceiverText(e.DataForm, Replace(SchemeDataRow("FReceiveName"), "@OA_ReceiveEmpID", ReceiveEmpID)), SetReceiverText(e.DataForm, Replace(SchemeDataRow("FReceiveCorp"), "@OA_ReceiveEmpID", ReceiveEmpID)), SetText(e.DataForm, Replace(SchemeDataRow("FContent"), "@OA_ReceiveEmpID", ReceiveEmpID)))
            Next

        End If
        SchemeDataTable.Dispose()
        SchemeDataTable = Nothing
    End Sub

    Private Sub OAEvent_AfterExamineSubmit(ByVal sender As Object, ByVal e As Easy.Win.OA.EventHandler.ExamineSubmitEventArgs) Handles OAEvent.AfterExamineSubmit
        Dim SchemeDataRow As DataRow
        Dim SchemeDataTable As DataTable
        Dim StepName As String
        Dim BillID As Integer
        Dim GuideItem As String
        Dim ReceiveEmpID, ReceiveUserID As Integer
        Dim ReferToOrg As String
        Dim OrgName() As String
        Dim ItemValue() As String

        ' For submissions, FCommandName holds the target examine step, so each step has its own
        ' schemes.
        SchemeDataTable = Cnn.GetDataTable("Select * from t_WeiXin_Scheme Where FModule=0 And FDataID='" & e.QueryID & "' And FCreateWhen='OASubmit' And " & _
                                           "FCommandName='" & e.ToExamineStep & "' And FActive=1 Order By FIndex")
        If SchemeDataTable.Rows.Count > 0 Then '审核流程中有微信内容
            '发给审核人，根据发起人微信号。
            ReceiveUserID = CInt(Mid(e.ToID, InStr(e.ToID, "U", CompareMethod.Binary) + 1))
            ReceiveEmpID = CInt(Cnn.GetSingleValue("Select FEmpID from t_User Where FID=" & ReceiveUserID))

            ' A bill data window supplies its current bill ID. Any other form is expected to
            ' expose an "FID" item.
            If TypeOf e.DataForm Is Easy.Win.EasyBill.DataWindow Then
                BillID = e.DataForm.CurBillID
            Else
                BillID = e.DataForm.ItemValue("FID")
            End If
            StepName = ""
            ReferToOrg = EasyOA.GetExamineReferToOrg(e.QueryType, e.QueryID, BillID)
            GuideItem = ""
            If ReferToOrg <> "" Then
                ' ReferToOrg holds two tab-separated lists joined by a double tab: organization
                ' names first, then item values. OrgName is indexed by ItemValue's count, so it
                ' needs at least as many entries.
                OrgName = Split(EasyFC.GetSubString(ReferToOrg, ControlChars.Tab & ControlChars.Tab, 1), ControlChars.Tab)
                ItemValue = Split(EasyFC.GetSubString(ReferToOrg, ControlChars.Tab & ControlChars.Tab, 2), ControlChars.Tab)
                For I As Integer = 0 To ItemValue.Length - 1
                    ' Options are lettered from A. Example: names "Sales","HR" with values
                    ' "Approve","Reject" give StepName "(A-Approve,B-Reject)" and GuideItem "A,B",
                    ' a tab, then "Sales,HR".
                    StepName = StepName & IIf(I > 0, ",", "") & Chr(65 + I) & "-" & ItemValue(I)
                    GuideItem = GuideItem & IIf(I > 0, ",", "") & Chr(65 + I)
                Next
                GuideItem = GuideItem & ControlChars.Tab
                For I As Integer = 0 To ItemValue.Length - 1
                    GuideItem = GuideItem & IIf(I > 0, ",", "") & OrgName(I)
                Next
                StepName = "(" & StepName & ")"
            End If
            For Each SchemeDataRow In SchemeDataTable.Rows
                ' GuideItem becomes the reply keys and ToID the process user. "[]" in the content
                ' is replaced with StepName before SetText runs, because SetText would otherwise
                ' remove the empty placeholder.
                SendWeiXin_Set(SchemeDataRow("FSchemeID"), SchemeDataRow("FReplyProc"), BillID, e.ToID, GuideItem, "单据系统", SchemeDataRow("FAppID"), SchemeDataRow("FAgentID"), _
                               SetReceiverText(e.DataForm, Replace(SchemeDataRow("FReceiveWXUserID"), "@OA_ReceiveEmpID", ReceiveEmpID)), SetReceiverText(e.DataForm, Replace(SchemeDataRow("FReceiveName"), "@OA_ReceiveEmpID", ReceiveEmpID)), SetReceiverText(e.DataForm, Replace(SchemeDataRow("FReceiveCorp"), "@OA_ReceiveEmpID", ReceiveEmpID)), SetText(e.DataForm, Replace(Replace(SchemeDataRow("FContent"), "[]", StepName), "@OA_ReceiveEmpID", ReceiveEmpID)))
            Next

        End If
        SchemeDataTable.Dispose()
        SchemeDataTable = Nothing
    End Sub
#End Region
#Region "基础模块事件"
    Private Sub BaseEvent_AssistantAfterUnDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.AssistantUnDeleteEventArgs) Handles BaseEvent.AssistantAfterUnDelete
    End Sub

    Private Sub BaseEvent_BasicAfterDelete(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicDeleteEventArgs) Handles BaseEvent.BasicAfterDelete
    End Sub

    Private Sub BaseEvent_BasicAfterSave(ByVal sender As Object, ByVal e As Easy.Win.EasyBase.EventHandler.BasicSaveEventArgs) Handles BaseEvent.BasicAfterSave
        If e.EditMode = Easy.Win.EasyBase.EventHandler.EditModeEnum.Add Then
        End If
    End Sub
#End Region
End Module
