' Stand-in for the maker's framework Easy.Win (not available): the small pieces 002/004/005 call --
' Easy.Win.OA (approval flow of bills: t_OA_Examine rows), Easy.Win.ICDevice (attendance card devices),
' Easy.Win.Input (bill input controls), Easy.Win.SMSC (short messages: queued in t_SMS_Send).
Namespace Easy.Win.OA
    Public Class EasyOA
        Private m_Event As New EventHandler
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

        ' Submits QueryID/Period for approval: a pending row of t_OA_Examine. True when submitted.
        Public Shared Function OASubmit(ByVal QueryID As String, ByVal Period As String) As Boolean
            Cnn().Execute("Insert Into t_OA_Examine(FQueryID,FPeriod,FUserID,FDate,FStatus) Values(@p1,@p2,@p3,@p4,0)", QueryID, Period, s_UserID, Now)
            Return True
        End Function

        Public Shared Sub Examine(ByVal QueryID As String, ByVal Period As String)
            Cnn().Execute("Update t_OA_Examine Set FStatus=1,FExamineUserID=@p1 Where FQueryID=@p2 And FPeriod=@p3", s_UserID, QueryID, Period)
        End Sub

        Public Shared Sub UnExamine(ByVal QueryID As String, ByVal Period As String)
            Cnn().Execute("Update t_OA_Examine Set FStatus=0 Where FQueryID=@p1 And FPeriod=@p2", QueryID, Period)
        End Sub

        Public Shared Sub ShowExamineDetail(ByVal ID As String)
            Dim f As New FrameworkForm("审批详情")
            f.Name = "frmExamineDetail"
            f.ShowTable(Cnn().GetDataTable("Select * from t_OA_Examine Where FQueryID + '-' + FPeriod=@p1", ID))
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
