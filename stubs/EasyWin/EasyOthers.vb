' Stand-in for the maker's framework Easy.Win (not available): the small pieces EasyRSGZ, Easy.Win.QyWeiXin and the main program call --
' Easy.Win.OA (approval flow: t_OA_DocInfo, t_oa_files, t_OA_Examine rows; its events come from bill windows only), Easy.Win.ICDevice (attendance card devices),
' Easy.Win.Input (bill input controls), Easy.Win.SMSC (short messages: queued in t_SMS_Send).
Namespace Easy.Win.OA
    ' The approval flow of a document source (a row of t_OA_DocInfo: FSrcType, FSrcID): a file FFileID =
    ' "<source>-<period>" in t_oa_files whose FCheckStep counts the passed steps (0 = submitted), each action
    ' logged in t_OA_Examine (FStatus 0 submitted, 1 passed, 2 returned). A bill window whose template has a flow
    ' runs 审核/反审核 through it (file "<template>-<bill>") and raises the events, on one hub, with the window as
    ' DataForm; the pay month's calls through the type name raise none.
    Public Class EasyOA
        Private Shared m_Event As New EventHandler
        ' The connection and operator of the approval calls made through the type name: the last ones given to an instance.
        Private Shared s_Connection As Easy.Win.EasyDBConnection
        Private Shared s_UserID As Integer

        Public Property Connection As Easy.Win.EasyDBConnection
            Get
                Return s_Connection
            End Get
            Set(ByVal Value As Easy.Win.EasyDBConnection)
                s_Connection = Value
            End Set
        End Property
        Public Property UserID As Integer
            Get
                Return s_UserID
            End Get
            Set(ByVal Value As Integer)
                s_UserID = Value
            End Set
        End Property

        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return m_Event
            End Get
        End Property

        Private Shared Function Cnn() As Easy.Win.EasyDBConnection
            If s_Connection Is Nothing Then Throw New InvalidOperationException("审批流程没有数据库连接。")
            Return s_Connection
        End Function

        ' The passed steps of the file, -1 when it was never submitted.
        Private Shared Function CheckStep(ByVal C As Easy.Win.EasyDBConnection, ByVal FileID As String) As Integer
            Dim v As Object = C.GetSingleValue("Select FCheckStep from t_oa_files Where FFileID=@p1", FileID)
            If v Is Nothing OrElse IsDBNull(v) Then Return -1
            Return CInt(v)
        End Function

        Private Shared Sub Log(ByVal C As Easy.Win.EasyDBConnection, ByVal UserID As Integer, ByVal QueryID As String, ByVal Period As String, ByVal Status As Integer)
            C.Execute("Insert Into t_OA_Examine(FQueryID,FPeriod,FUserID,FDate,FStatus,FExamineUserID) Values(@p1,@p2,@p3,@p4,@p5,@p3)", QueryID, Period, UserID, Now, Status)
        End Sub

        ' The calls through the type name (the pay month's) have no document window, so they raise no events:
        ' the handlers of the events read the bill window (DataForm).
        ' Submits QueryID/Period for approval (the source needs its t_OA_DocInfo row). True when submitted.
        Public Shared Function OASubmit(ByVal QueryID As String, ByVal Period As String) As Boolean
            Return Submit(Cnn(), s_UserID, QueryID, Period, Nothing)
        End Function

        ' 审批: the submitted file passes its next step.
        Public Shared Sub Examine(ByVal QueryID As String, ByVal Period As String)
            Pass(Cnn(), s_UserID, QueryID, Period, Nothing)
        End Sub

        ' 撤销审批: the last passed step is taken back.
        Public Shared Sub UnExamine(ByVal QueryID As String, ByVal Period As String)
            TakeBack(Cnn(), s_UserID, QueryID, Period, Nothing)
        End Sub

        ' 审核 (Check) / 反审核 of bill BillID of template TemplateID in its window DataForm: when the template has
        ' an approval flow, 审核 submits the bill, or passes its step once submitted, and 反审核 takes a passed
        ' step back, with DataForm in the events. True when the bill is then checked/unchecked.
        Friend Shared Function BillExamine(ByVal C As Easy.Win.EasyDBConnection, ByVal UserID As Integer, ByVal TemplateID As String, ByVal BillID As Integer, ByVal DataForm As Object, ByVal Check As Boolean) As Boolean
            If CInt(C.GetSingleValue("Select count(*) from t_OA_DocInfo Where FSrcID=@p1", TemplateID)) = 0 Then Return True
            If Not Check Then Return TakeBack(C, UserID, TemplateID, CStr(BillID), DataForm)
            If CheckStep(C, TemplateID & "-" & BillID) >= 0 Then Return Pass(C, UserID, TemplateID, CStr(BillID), DataForm)
            Submit(C, UserID, TemplateID, CStr(BillID), DataForm)
            Return False
        End Function

        Private Shared Function Submit(ByVal C As Easy.Win.EasyDBConnection, ByVal UserID As Integer, ByVal QueryID As String, ByVal Period As String, ByVal DataForm As Object) As Boolean
            If CInt(C.GetSingleValue("Select count(*) from t_OA_DocInfo Where FSrcID=@p1", QueryID)) = 0 Then
                MsgBox("没有设置审批流程！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            Dim FileID As String = QueryID & "-" & Period
            If CheckStep(C, FileID) > 0 Then
                MsgBox("该单据已在审批中！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            If CheckStep(C, FileID) < 0 Then C.Execute("Insert Into t_oa_files(FFileID,FCheckStep) Values(@p1,0)", FileID)
            Log(C, UserID, QueryID, Period, 0)
            If DataForm IsNot Nothing Then m_Event.RaiseSubmit(New EventHandler.ExamineSubmitEventArgs With {.QueryID = QueryID, .QueryType = 4, .ToExamineStep = 1, .ToID = "U" & UserID, .DataForm = DataForm})
            Return True
        End Function

        Private Shared Function Pass(ByVal C As Easy.Win.EasyDBConnection, ByVal UserID As Integer, ByVal QueryID As String, ByVal Period As String, ByVal DataForm As Object) As Boolean
            Dim FileID As String = QueryID & "-" & Period
            If CheckStep(C, FileID) < 0 Then
                MsgBox("该单据还没有提交审批！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            C.Execute("Update t_oa_files Set FCheckStep=FCheckStep+1 Where FFileID=@p1", FileID)
            Log(C, UserID, QueryID, Period, 1)
            If DataForm IsNot Nothing Then m_Event.RaisePass(New EventHandler.ExaminePassEventArgs With {.QueryID = QueryID, .FromID = "U" & UserID, .DataForm = DataForm})
            MsgBox("审批通过！", MsgBoxStyle.Information, "提示")
            Return True
        End Function

        Private Shared Function TakeBack(ByVal C As Easy.Win.EasyDBConnection, ByVal UserID As Integer, ByVal QueryID As String, ByVal Period As String, ByVal DataForm As Object) As Boolean
            Dim FileID As String = QueryID & "-" & Period
            If CheckStep(C, FileID) <= 0 Then
                MsgBox("该单据没有可撤销的审批！", MsgBoxStyle.Exclamation, "提示")
                Return False
            End If
            C.Execute("Update t_oa_files Set FCheckStep=FCheckStep-1 Where FFileID=@p1", FileID)
            Log(C, UserID, QueryID, Period, 2)
            If DataForm IsNot Nothing Then m_Event.RaiseReturn(New EventHandler.ExamineReturnEventArgs With {.QueryID = QueryID, .FromID = "U" & UserID, .DataForm = DataForm})
            MsgBox("已撤销审批！", MsgBoxStyle.Information, "提示")
            Return True
        End Function

        ' 审批明细: the actions logged for the file ID ("<source>-<period>").
        Public Shared Sub ShowExamineDetail(ByVal ID As String)
            Dim f As New FrameworkForm("审批详情")
            f.Name = "frmExamineDetail"
            f.ShowTable(Cnn().GetDataTable("Select FDate,FUserID,case FStatus when 0 then '提交' when 1 then '通过' else '撤销' end as FAction from t_OA_Examine Where FQueryID + '-' + FPeriod=@p1 Order by FDate", ID))
            f.Status.Text = "已通过" & Math.Max(CheckStep(Cnn(), ID), 0) & "步"
            f.ShowDialog()
            f.Dispose()
        End Sub

        ' The organisations a step may be referred to: "names<TAB><TAB>values"; none are set up here.
        Public Function GetExamineReferToOrg(ByVal QueryType As Object, ByVal QueryID As Object, ByVal BillID As Object) As String
            Return ""
        End Function
    End Class

    Public Class EventHandler
        Public Class ExaminePassEventArgs
            Inherits System.EventArgs
            Public QueryID As String
            Public FromID As String
            Public DataForm As Object
        End Class
        Public Class ExamineReturnEventArgs
            Inherits System.EventArgs
            Public QueryID As String
            Public FromID As String
            Public DataForm As Object
        End Class
        Public Class ExamineSubmitEventArgs
            Inherits System.EventArgs
            Public QueryID As String
            Public QueryType As Object
            Public ToExamineStep As Integer
            Public ToID As String
            Public DataForm As Object
        End Class
        Public Event AfterExaminePass(ByVal sender As Object, ByVal e As ExaminePassEventArgs)
        Public Event AfterExamineReturn(ByVal sender As Object, ByVal e As ExamineReturnEventArgs)
        Public Event AfterExamineSubmit(ByVal sender As Object, ByVal e As ExamineSubmitEventArgs)
        Friend Sub RaisePass(ByVal e As ExaminePassEventArgs)
            RaiseEvent AfterExaminePass(Me, e)
        End Sub
        Friend Sub RaiseReturn(ByVal e As ExamineReturnEventArgs)
            RaiseEvent AfterExamineReturn(Me, e)
        End Sub
        Friend Sub RaiseSubmit(ByVal e As ExamineSubmitEventArgs)
            RaiseEvent AfterExamineSubmit(Me, e)
        End Sub
    End Class
End Namespace

Namespace Easy.Win.ICDevice
    Public Class ICDevice
        Public Connection As Easy.Win.EasyDBConnection
        Public UserID As Integer
        Public Employee_ItemClassID As String = "01"

        ' The attendance card devices: none can be attached here, so the window lists none.
        Public Shared Sub DeviceMgr()
            Dim f As New FrameworkForm("考勤设备管理")
            f.Name = "frmDeviceMgr"
            Dim t As New DataTable
            t.Columns.Add("设备")
            t.Columns.Add("端口")
            t.Columns.Add("状态")
            f.ShowTable(t)
            f.Status.Text = "没有连接考勤设备。"
            f.ShowDialog()
            f.Dispose()
        End Sub
    End Class
End Namespace

Namespace Easy.Win.Input
    Public Class EasyTextBox
        Inherits TextBox
        Public DB_FieldName As String = ""
        Public Property Value As Object
            Get
                Return Text
            End Get
            Set(ByVal v As Object)
                Text = CStr(Easy.Win.EasyFC.IsNull(v, ""))
            End Set
        End Property
    End Class
    Public Class EasyCheckBox
        Inherits CheckBox
        Public DB_FieldName As String = ""
        Public Property Value As Object
            Get
                Return Checked
            End Get
            Set(ByVal v As Object)
                Checked = CBool(Val(Easy.Win.EasyFC.IsNull(v, 0)) <> 0)
            End Set
        End Property
    End Class
    Public Class EasyRadioButton
        Inherits RadioButton
        Public DB_FieldName As String = ""
        Public Property Value As Object
            Get
                Return Checked
            End Get
            Set(ByVal v As Object)
                Checked = CBool(Val(Easy.Win.EasyFC.IsNull(v, 0)) <> 0)
            End Set
        End Property
    End Class
End Namespace

Namespace Easy.Win.SMSC
    Public Class SMSC
        ' Queues a short message for the SMS gateway (no gateway here): a row of t_SMS_Send.
        Public Shared Sub SendSMS(ByVal Cnn As Easy.Win.EasyDBConnection, ByVal Mobile As String, ByVal Content As String, ByVal Extra As Object)
            Cnn.Execute("Insert Into t_SMS_Send(FMobile,FContent,FDate) Values(@p1,@p2,@p3)", Mobile, Content, Now)
        End Sub
    End Class
End Namespace
