Imports Xunit

' 004 (Easy.Win.QyWeiXin), joined as the program joins it (EasyRSGZ's Connection and UserID): a bill saved or checked
' in the bill window sends its active t_WeiXin_Scheme texts to the receivers the scheme names, through the WeChat
' API stand-in.
Public Class WeiXinEventTests
    <Fact>
    Public Sub BillSavedAndCheckedSendTheSchemesNotices()
        Dim Corp = PayNoticeTests.Server.AddCorp("billcorp", "sec2")
        Using D As New Db
            PayNoticeTests.Seed(D,
                "Create Table Bill_Leave_Base (FBillID int, FEmpID int, FDays int, FCheck1 bit)",
                "Create Table Bill_Leave_Detail (FBillID int, FHours int)",
                "Insert Into Bill_Leave_Base Values(1,1,2,0)",
                "Insert Into Bill_Leave_Detail Values(1,8)",
                "Insert Into Bill_Leave_Detail Values(1,4)",
                "Insert Into t_m_form(FFormID,FName,FUpdateTableName) Values('Leave','请假单','Bill_Leave_Base')",
                "Insert Into t_r_syspara(FKey,FValue) Values('@Company','易工')",
                "Insert Into t_weixin(FAppID,FType,FAppSecret) Values('billcorp',1,'sec2')",
                "Insert Into t_weixin_agent(FAppID,FAgentID,FAppSecret) Values('billcorp',7,'sec2')",
                "Insert Into t_weixin_qyusers(FUserID,FAppID,FBoundERPItemID) Values('zhangsan','billcorp',1)",
                "Insert Into t_WeiXin_Scheme(FSchemeID,FModule,FDataID,FCreateWhen,FActive,FIndex,FReplyProc,FAppID,FAgentID,FReceiveWXUserID,FReceiveName,FReceiveCorp,FContent) " &
                "Values('s1',0,'Leave','Save',1,1,0,'billcorp',7,'u1,party:2,tag:3,@all','','','text:text:请假[FDays]天[Detail.FHours]小时[@Company]')",
                "Insert Into t_WeiXin_Scheme(FSchemeID,FModule,FDataID,FCreateWhen,FActive,FIndex,FReplyProc,FAppID,FAgentID,FReceiveWXUserID,FReceiveName,FReceiveCorp,FContent) " &
                "Values('s2',0,'Leave','Check1',1,1,0,'billcorp',7,'select FUserID from t_weixin_qyusers where FBoundERPItemID=[FEmpID]','','','text:text:已批准[FDays')",
                "Insert Into t_WeiXin_Scheme(FSchemeID,FModule,FDataID,FCreateWhen,FActive,FIndex,FReplyProc,FAppID,FAgentID,FReceiveWXUserID,FReceiveName,FReceiveCorp,FContent) " &
                "Values('s3',0,'Leave','Check1',0,2,0,'billcorp',7,'u9','','','text:text:inactive')")
            Dim RSGZ As New EasyRSGZ.EasyRSGZ With {.Connection = D.Cnn, .UserID = 1}
            Dim Bill As New Easy.Win.EasyBill.EasyBill With {.Connection = D.Cnn}
            Db.Drive(Sub() Bill.ShowBill("Leave", , , 1),
                     Sub(f As Form)
                         ' 审核 (checked: the bill's employee through the scheme's SELECT), then 3 days and 保存.
                         Db.Find(Of Button)(f, "cmdCheck").PerformClick()
                         Db.Find(Of TextBox)(f, "FDays").Text = "3"
                         Db.Find(Of Button)(f, "btnOK").PerformClick()
                     End Sub)
            Assert.Equal(3, CInt(D.Value("Select FDays from Bill_Leave_Base")))
            Dim Sent As String() = Corp.Messages.ToArray()
            Assert.Equal(5, Sent.Length)
            Assert.Contains("""content"":""已批准[FDays""", Sent(0))
            Assert.Contains("""touser"":""zhangsan""", Sent(0))
            For Each Receiver As String In {"""touser"":""u1""", """toparty"":""2""", """totag"":""3""", """touser"":""@all"""}
                Assert.Contains(Sent.Skip(1), Function(m) m.Contains(Receiver) AndAlso m.Contains("""content"":""请假3天8 4小时易工"""))
            Next
        End Using
    End Sub
End Class
