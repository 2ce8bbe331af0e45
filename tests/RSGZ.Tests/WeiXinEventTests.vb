Imports Xunit

' Easy.Win.QyWeiXin, joined as the program joins it (EasyRSGZ's Connection and UserID): a bill saved, checked
' or taken through its approval flow in the bill window sends its active t_WeiXin_Scheme texts to the receivers the
' scheme names, through the WeChat API stand-in.
Public Class WeiXinEventTests
    <Fact>
    Public Sub BillSavedAndCheckedSendTheSchemesNotices()
        ' AddCorp registers the corp id and secret that the t_weixin rows below repeat, and
        ' Corp.Messages is read afterwards as the list of JSON message bodies it received, in the
        ' order they were sent.
        Dim Corp = PayNoticeTests.Server.AddCorp("billcorp", "sec2")
        Using D As New Db
            ' The bound WeChat user is tied to ERP item 1, which is the bill's FEmpID, so scheme
            ' s2's SELECT finds that user when [FEmpID] is replaced with 1. Scheme s3 is for the
            ' same Check1 event but has FActive=0, so it must send nothing.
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
            ' Db.Drive opens bill 1 of the Leave form and runs the callback on the shown bill
            ' window. The check comes first, so FDays is still 2 when the Check1 notice is built,
            ' and its text has no field that shows this.
            Db.Drive(Sub() Bill.ShowBill("Leave", , , 1),
                     Sub(f As Form)
                         ' 审核 (checked: the bill's employee through the scheme's SELECT), then 3 days and 保存.
                         Db.Find(Of Button)(f, "cmdCheck").PerformClick()
                         ' The change is made after checking, so only the Save notice can show the
                         ' new value of 3.
                         Db.Find(Of TextBox)(f, "FDays").Text = "3"
                         Db.Find(Of Button)(f, "btnOK").PerformClick()
                     End Sub)
            ' The Save scheme's [FDays] reads this saved value, which is why the content asserted
            ' below says 3 days.
            Assert.Equal(3, CInt(D.Value("Select FDays from Bill_Leave_Base")))
            Dim Sent As String() = Corp.Messages.ToArray()
            ' One message comes from Check1 (s2 only, because s3 is inactive). Four come from
            ' Save, one for each comma-separated entry in s1's receiver list: 1 + 4 = 5.
            Assert.Equal(5, Sent.Length)
            ' The bracket in s2's text is never closed, so the text is sent literally and no field
            ' is put in.
            Assert.Contains("""content"":""已批准[FDays""", Sent(0))
            Assert.Contains("""touser"":""zhangsan""", Sent(0))
            ' A plain entry goes to touser, "party:" and "tag:" entries go to toparty and totag,
            ' and @all stays a touser. Skip(1) leaves out the check message, which is sent first;
            ' the order of the four Save messages is not checked.
            For Each Receiver As String In {"""touser"":""u1""", """toparty"":""2""", """totag"":""3""", """touser"":""@all"""}
                ' [FDays] becomes 3. [Detail.FHours] joins the two detail rows, 8 and 4, with a
                ' space. [@Company] is the t_r_syspara value for that key.
                Assert.Contains(Sent.Skip(1), Function(m) m.Contains(Receiver) AndAlso m.Contains("""content"":""请假3天8 4小时易工"""))
            Next
        End Using
    End Sub

    ' A bill whose template has an approval flow: 审核 submits it, 审核 again passes and checks it, 反审核 takes the
    ' passed step back and unchecks it; each OA event sends its scheme's text with the bill's fields.
    <Fact>
    Public Sub BillInApprovalFlowSendsTheOASchemesNotices()
        ' A separate corp keeps this test's Corp.Messages apart from messages sent to other corps
        ' on the shared server.
        Dim Corp = PayNoticeTests.Server.AddCorp("oacorp", "sec3")
        ' Each scheme uses the event name as both FSchemeID and FCreateWhen and sets FCommandName
        ' to '1', so the three rows differ only in event, receiver and text.
        Dim Scheme As Func(Of String, String, String, String) = Function(CreateWhen, Receiver, Content) "Insert Into t_WeiXin_Scheme(FSchemeID,FModule,FDataID,FCreateWhen,FCommandName,FActive,FIndex,FReplyProc,FAppID,FAgentID,FReceiveWXUserID,FReceiveName,FReceiveCorp,FContent) " &
            "Values('" & CreateWhen & "',0,'Leave','" & CreateWhen & "','1',1,1,0,'oacorp',7,'" & Receiver & "','','','text:text:" & Content & "')"
        Using D As New Db
            ' The t_OA_DocInfo row puts the Leave form under an approval flow. User 1 gets FEmpID
            ' 1, the ERP item bound to the WeChat user. The submit notice reaches that user only
            ' if @OA_ReceiveEmpID resolves to 1, even though the bill's own FEmpID is 2.
            PayNoticeTests.Seed(D,
                "Create Table Bill_Leave_Base (FBillID int, FEmpID int, FDays int, FCheck1 bit)",
                "Insert Into Bill_Leave_Base Values(1,2,3,0)",
                "Insert Into t_m_form(FFormID,FName,FUpdateTableName) Values('Leave','请假单','Bill_Leave_Base')",
                "Insert Into t_OA_DocInfo(FSrcType,FSrcID) Values(1,'Leave')",
                "Update t_User Set FEmpID=1 Where FID=1",
                "Insert Into t_weixin(FAppID,FType,FAppSecret) Values('oacorp',1,'sec3')",
                "Insert Into t_weixin_agent(FAppID,FAgentID,FAppSecret) Values('oacorp',7,'sec3')",
                "Insert Into t_weixin_qyusers(FUserID,FAppID,FBoundERPItemID) Values('zhangsan','oacorp',1)",
                Scheme("OASubmit", "select FUserID from t_weixin_qyusers where FBoundERPItemID=@OA_ReceiveEmpID", "待审请假[FDays]天"),
                Scheme("OAExamineFinal", "u2", "已批准请假[FDays]天"),
                Scheme("OAExamineReturn", "u2", "已撤回请假[FDays]天"))
            Dim RSGZ As New EasyRSGZ.EasyRSGZ With {.Connection = D.Cnn, .UserID = 1}
            Dim Bill As New Easy.Win.EasyBill.EasyBill With {.Connection = D.Cnn, .UserID = 1}
            Dim Seen As New List(Of String)
            Dim Messages As List(Of String) = Db.Drive(Sub() Bill.ShowBill("Leave", , , 1),
                     Sub(f As Form)
                         ' The first check submits, the second passes the final step and checks
                         ' the bill, and the uncheck returns it. After each click, the bill's
                         ' check state and the newest message are recorded together.
                         For Each Cmd As String In {"cmdCheck", "cmdCheck", "cmdUnCheck"}
                             Db.Find(Of Button)(f, Cmd).PerformClick()
                             ' Last() throws on an empty list, so each click must already have
                             ' sent a message by the time PerformClick returns.
                             Seen.Add(D.Value("Select count(*) from Bill_Leave_Base Where FCheck1=1") & " " & Corp.Messages.Last())
                         Next
                         f.Close()
                     End Sub)
            Assert.Equal(3, Seen.Count)
            ' After submitting, the bill is not yet checked (count 0), and the notice goes to the
            ' user the OA SELECT resolved.
            Assert.StartsWith("0 ", Seen(0))
            Assert.Contains("""touser"":""zhangsan""", Seen(0))
            Assert.Contains("""content"":""待审请假3天""", Seen(0))
            ' Only the final pass sets FCheck1, so the count becomes 1 here and drops back to 0
            ' after the uncheck.
            Assert.StartsWith("1 ", Seen(1))
            Assert.Contains("""content"":""已批准请假3天""", Seen(1))
            Assert.StartsWith("0 ", Seen(2))
            Assert.Contains("""content"":""已撤回请假3天""", Seen(2))
            ' Three messages means exactly one per event and no extra sends.
            Assert.Equal(3, Corp.Messages.Count)
            ' t_OA_Examine holds one row per step for form Leave, bill 1. In row order their
            ' FStatus values are 0, 1 and 2.
            Assert.Equal("0 1 2", String.Join(" ", D.Cnn.GetDataTable("Select FStatus from t_OA_Examine Where FQueryID='Leave' And FPeriod='1'").Rows.Cast(Of DataRow).Select(Function(r) r(0))))
            Assert.Equal(2, Messages.Count)
        End Using
    End Sub
End Class
