Imports System.IO
Imports Xunit

' The pay screen's printing, SMS and WeChat notices and reports (frmPayMgr opened through EasyRSGZ.PayMgr
' as frmMain runs it); WeChat goes to the WeiXinServer stand-in, printing to the files of EasyPrint's Print folder.
Public Class PayNoticeTests
    ''' <summary>
    ''' The server starts once, when the class is first used, and all tests share it. Each test adds
    ''' its own corp through AddCorp and reads only that corp's messages.
    ''' </summary>
    Public Shared ReadOnly Server As WeiXinServer.Server = StartServer()
    ''' <summary>
    ''' Printed output is read back as the files written into the Print folder beside the EasyPrint
    ''' assembly.
    ''' </summary>
    Private Shared ReadOnly PrintDir As String = Path.Combine(Path.GetDirectoryName(GetType(Easy.Win.EasyPrint.EasyPrint).Assembly.Location), "Print")

    Private Shared Function StartServer() As WeiXinServer.Server
        ' Binding to port 0 lets the OS pick a free port; the listener is stopped so the server
        ' can take that port.
        Dim l As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        l.Start()
        Dim s As New WeiXinServer.Server(CType(l.LocalEndpoint, Net.IPEndPoint).Port)
        l.Stop()
        s.Start()
        ' QyWeiXinApiBase points at this server before any test sends. That is how the WeChat
        ' sends in SendsSmsAndWeChatNoticesWithTheRowsValues show up in Corp.Messages.
        Environment.SetEnvironmentVariable("QyWeiXinApiBase", s.BaseAddress)
        Return s
    End Function

    ''' <summary>
    ''' More runs after the base rows, so extra rows can refer to them. 张三 has a mobile, a sex, bank
    ''' 工行, 6000 pay and 30 tax. 李四 has a mobile only, 4000 pay and 0 tax, which is what later
    ''' separates the tax report and the NULL placeholders.
    ''' </summary>
    Public Shared Sub Seed(ByVal D As Db, ByVal ParamArray More() As String)
        For Each Sql As String In New String() {
            "Insert Into Base_Dept(FCode,FName,FFullName,FNodeKey) Values('01','生产部','生产部','01')",
            "Insert Into t_Employee(FCode,FName,FParentID,FMobile,FSex) Values('E001','张三',1,'13800000001','男')",
            "Insert Into t_Employee(FCode,FName,FParentID,FMobile) Values('E002','李四',1,'13800000002')",
            "Insert Into gz_Projects(FProjID,FProjName,FIndex) Values(1,'职员工资',1)",
            "Insert Into gz_projects_pay(FProjID,FYear,FMonth,FCheck) Values(1,2024,5,0)",
            "Insert Into gz_column(FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FIndex,FColumnExpression) Values(1,'gz_01','基本工资','',2,1,1,0,1,'')",
            "Insert Into gz_column(FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FIndex,FColumnExpression) Values(1,'gz_02','扣缴个税','',2,1,1,0,2,'')",
            "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,FBank,gz_01,gz_02) Values(2024,5,1,1,1,'工行',6000,30)",
            "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,gz_01,gz_02) Values(2024,5,1,2,1,4000,0)"}.Concat(More)
            D.Cnn.Execute(Sql)
        Next
    End Sub

    ' Signs in User, then opens 月度工资 for 2024-5, scheme 1.
    Public Shared Function OpenPay(ByVal D As Db, Optional ByVal User As String = "Admin") As Form
        ' Sign-in comes first because PayMgrTests.Open expects a signed-in user.
        PayMgrTests.SignIn(User)
        Return PayMgrTests.Open(D, 2024, 5, 1)
    End Function

    ' Clicks the menu entry Text (at any depth of the main menu) of the pay screen, driving what it opens.
    Public Shared Function Click(ByVal Pay As Form, ByVal Text As String, Optional ByVal OnForm As Action(Of Form) = Nothing) As List(Of String)
        ' Find is declared as Nothing first so the lambda can call itself. It searches depth first
        ' and returns the first item whose Text matches in menu order, nested submenus included,
        ' unlike PayMgrTests.MenuItem, which looks one level deep.
        Dim Find As Func(Of ToolStripItemCollection, ToolStripItem) = Nothing
        Find = Function(Items)
                   For Each i As ToolStripItem In Items
                       If i.Text = Text Then Return i
                       If TypeOf i Is ToolStripMenuItem Then
                           Dim Sub1 As ToolStripItem = Find(CType(i, ToolStripMenuItem).DropDownItems)
                           If Sub1 IsNot Nothing Then Return Sub1
                       End If
                   Next
                   Return Nothing
               End Function
        ' If no item matches, Item is Nothing and PerformClick below throws, failing the test.
        Dim Item As ToolStripItem = Find(Db.Find(Of MenuStrip)(Pay, "C1MainMenu1").Items)
        Return Db.Drive(Sub() Item.PerformClick(), OnForm)
    End Function

    ' 打印 / 打印预览 with the print format Format chosen; the text of the files printed.
    Private Shared Function Print(ByVal Pay As Form, ByVal Command As String, ByVal Format As String, Optional ByVal OnForm As Action(Of Form) = Nothing) As String
        ' Old output is removed first, so only this call's printed files are read back.
        If Directory.Exists(PrintDir) Then Directory.Delete(PrintDir, True)
        Click(Pay, Command, Sub(f As Form)
                                If f.Name = "frmPrintFormatSel" Then
                                    Dim g As DataGridView = Db.Find(Of DataGridView)(f, "Grid")
                                    ' The format row is chosen by its FName cell and made current
                                    ' through its first cell. First throws if the template list
                                    ' has no such name.
                                    g.CurrentCell = g.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("FName").Value) = Format).Cells(0)
                                    CType(f, Easy.Win.FrameworkForm).ClickButton("cmdOK")
                                ElseIf OnForm IsNot Nothing Then
                                    OnForm(f)
                                End If
                            End Sub)
        ' With no folder, nothing was printed, and the result is the empty string.
        If Not Directory.Exists(PrintDir) Then Return ""
        ' Files are read in name order and joined with LF, so multi-file output compares in a
        ' stable order.
        Return String.Join(vbLf, Directory.GetFiles(PrintDir).OrderBy(Function(n) n).Select(Function(n) File.ReadAllText(n)))
    End Function

    Private Shared Sub PreviewButton(ByVal f As Form, ByVal Name As String)
        ' The preview's buttons are reached through its first ToolStrip, by item name.
        f.Controls.OfType(Of ToolStrip)().First().Items(Name).PerformClick()
    End Sub

    <Fact>
    Public Sub PrintsPaySheetPayslipsTaxReportWrappedAndBatchPayslips()
        Using D As New Db
            ' The tax rows bind gz_02 as the withheld tax, set a 5000 deduction and the formula
            ' [基本工资]-[减除费用]. For 张三 that gives 6000 - 5000 = 1000 taxable with 30 withheld. The
            ' template paybill工资单 prints two fields.
            Seed(D, "Insert Into t_r_syspara(FKey,FValue) Values('个税绑定字段-1-扣缴所得税','gz_02')",
                 "Insert Into t_r_syspara(FKey,FValue) Values('个税绑定字段-1-减费用额UDF','5000')",
                 "Insert Into t_r_syspara(FKey,FValue) Values('个税公式-1-参与计算项目','gz_01')",
                 "Insert Into t_r_syspara(FKey,FValue) Values('个税公式-1-应纳税所得额公式','[基本工资]-[减除费用]')",
                 "Insert Into t_PrintTemplate(FTemplateClass,FItemClassID,FName) Values(1,'01','paybill工资单')",
                 "Insert Into t_PrintTemplateField(FName,FIndex,FType,FFieldName,FCaption) Values('paybill工资单',0,1,'FEmpName','姓名')",
                 "Insert Into t_PrintTemplateField(FName,FIndex,FType,FFieldName,FCaption) Values('paybill工资单',1,1,'gz_01','基本工资')")
            Dim Pay As Form = OpenPay(D)
            Try
                ' 工资表: one table with the 签字 column; 工资条: the header repeated on each employee's strip.
                Dim Sheet As String = Print(Pay, "打印(&P)", "工资表")
                ' CR is stripped so the \n in the pattern matches CRLF and LF output alike. Lines
                ' run: title, header ending in 签字, then 张三's row.
                Assert.Matches("2024年5月份职员工资\n.*基本工资.*签字\n.*张三.*6000", Sheet.Replace(vbCr, ""))
                Dim Strips As String = Print(Pay, "打印(&P)", "工资条")
                ' Splitting on 基本工资 gives one more piece than its occurrences. Two strips, each
                ' with its own header, give 3 pieces, so 2.
                Assert.Equal(2, Strips.Split(New String() {"基本工资"}, StringSplitOptions.None).Length - 1)
                ' 扣缴个人所得税报告表 (previewed, printed from the preview): only the employee with tax, with the bound
                ' columns and the formula (6000 - 5000).
                Dim Tax As String = Print(Pay, "打印预览(&V)", "扣缴个人所得税报告表", Sub(f As Form)
                                                                                          ' From the preview, printing writes the files and
                                                                                          ' closing the form lets Drive return.
                                                                                          PreviewButton(f, "cmdPrint")
                                                                                          f.Close()
                                                                                      End Sub)
                ' The pattern fixes the field order: name, income type, the 5000 deduction, 1000
                ' taxable, 30 tax, the month and 6000 income.
                Assert.Matches("张三.*工资.*5000.*1000.*30.*5月份.*6000", Tax)
                Assert.DoesNotContain("李四", Tax)
                ' 折行工资条: 折行列设置 in the preview sets a break at 扣缴个税; the regenerated slips hold 4 lines each.
                Dim Wrapped As String = Print(Pay, "打印预览(&V)", "折行工资条", Sub(f As Form)
                                                                            ' frmGztBreakSet is the window opened by
                                                                            ' cmdSetBreakColumn below. Any other form reaching
                                                                            ' here is the preview itself.
                                                                            If f.Name = "frmGztBreakSet" Then
                                                                                Dim L As CheckedListBox = Db.Find(Of CheckedListBox)(f, "CheckedListBox1")
                                                                                L.SetItemChecked(L.Items.IndexOf("扣缴个税"), True)
                                                                                Db.Find(Of Button)(f, "btnOK").PerformClick()
                                                                            Else
                                                                                ' The break is set before printing, so the slips are
                                                                                ' regenerated with it.
                                                                                PreviewButton(f, "cmdSetBreakColumn")
                                                                                PreviewButton(f, "cmdPrint")
                                                                                f.Close()
                                                                            End If
                                                                        End Sub)
                ' The break is saved as the column name gz_02, not its description 扣缴个税.
                Assert.Equal("gz_02", D.Value("Select FValue from t_r_syspara Where FKey='折行工资列-zhgzt-1-01'"))
                ' The dashed line sits between slips. Two employees give one separator and two
                ' pieces.
                Dim Slips() As String = Wrapped.Replace(vbCr, "").Split(New String() {"- - - - - - - - - - - - - - - - - - - -" & vbLf}, StringSplitOptions.None)
                Assert.Equal(2, Slips.Length)
                ' The first slip has four lines: title, header up to 签字, 张三's first-line values,
                ' then the wrapped header from 扣缴个税 and its value 30.00. Amounts here print as
                ' 6,000.00, unlike the plain 6000 of the sheet.
                Assert.Matches("^.*\n序号.*姓名\t基本工资\t签字\n1\t.*张三\t6,000.00\t.*\n1\t.*扣缴个税\t.*\n1\t.*30.00\t.*\n$", Slips(0))
                ' A batch of payslips (paybill…): rows 2 to 2 of the grid, one payslip.
                Dim Bills As String = Print(Pay, "打印(&P)", "paybill工资单", Sub(f As Form)
                                                                              ' With 2 in the range prompt, the pattern below
                                                                              ' expects 李四's payslip at the start of the output.
                                                                              Db.Find(Of NumericUpDown)(f, "NumericUpDown1").Value = 2
                                                                              Db.Find(Of Button)(f, "btnOK").PerformClick()
                                                                          End Sub)
                ' The payslip prints its title, then each template field as FFieldName: value. The
                ' ^ anchor makes 李四's slip the first file in name order.
                Assert.Matches("^工资单-李四\nFEmpName: 李四\ngz_01: 4000", Bills.Replace(vbCr, ""))
            Finally
                Pay.Close()
                Directory.Delete(PrintDir, True)
            End Try
        End Using
    End Sub

    ' 折行工资条 with more visible pay columns than its line holds: the 签字 column stays last.
    <Fact>
    Public Sub WrappedPayslipKeepsTheSignatureWhenPayColumnsFillTheLine()
        Using D As New Db
            ' Range(3, 7) yields 3 through 9, so gz_03 to gz_09 are added as 项3 to 项9 with FIndex
            ' 3 to 9. With the two seeded columns that makes nine visible pay columns.
            Seed(D, Enumerable.Range(3, 7).Select(Function(n) "Insert Into gz_column(FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FIndex,FColumnExpression) Values(1,'gz_0" & n & "','项" & n & "','',2,1,1,0," & n & ",'')").ToArray())
            Dim Pay As Form = OpenPay(D)
            Try
                ' Despite the many columns, the header still ends with 签字 after 项3 and the columns
                ' after it.
                Assert.Matches("\n序号.*姓名\t基本工资\t扣缴个税\t项3.*\t签字\n", Print(Pay, "打印(&P)", "折行工资条").Replace(vbCr, ""))
            Finally
                Pay.Close()
                Directory.Delete(PrintDir, True)
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub WithoutThePrintRightNothingIsPrinted()
        Using D As New Db
            ' The right row points at user id 2, the id the Clerk row must get. It grants only the
            ' view right for scheme 1, not printing.
            Seed(D, "Insert Into t_User(FName,FPwd,FEmpID,FIsAdmin,FDisabled) Values('Clerk','',0,0,0)",
                 "Insert Into t_UserRight(FUserID,FRightCode) Values(2,'Sys-PayProject-1.View')")
            Dim Pay As Form = OpenPay(D, "Clerk")
            Try
                If Directory.Exists(PrintDir) Then Directory.Delete(PrintDir, True)
                Dim Opened As New List(Of String)
                ' The refusal arrives as a message. The callback records any window other than the
                ' pay screen, so an empty Opened list shows no format choice or preview appeared.
                Assert.Contains(Click(Pay, "打印(&P)", Sub(f) If f.Name <> "frmPayMgr" Then Opened.Add(f.Name)), Function(m) m.Contains("没有此操作权限"))
                Assert.Empty(Opened)
                ' No Print folder means nothing was written at all.
                Assert.False(Directory.Exists(PrintDir))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub SendsSmsAndWeChatNoticesWithTheRowsValues()
        ' AddCorp returns a corp whose Messages collects each message posted to it for paycorp.
        Dim Corp = Server.AddCorp("paycorp", "sec")
        Using D As New Db
            ' The SMS placeholders mix raw fields ([FMobile], [FSex], [FBank]) with a column
            ' description ([基本工资]). The WeChat scheme id is gz_pay_notify_ followed by the scheme
            ' name, and only 张三 (ERP item 1) is bound to a WeChat user.
            Seed(D, "Insert Into t_SMS_Scheme(FSchemeID,FReceiveMobileNo,FContent) Values('gz_pay_notify','[FMobile]','[FEmpName]([FSex])5月基本工资[基本工资]元[FBank]')",
                 "Insert Into t_weixin(FAppID,FType,FAppSecret) Values('paycorp',1,'sec')",
                 "Insert Into t_weixin_agent(FAppID,FAgentID,FAppSecret) Values('paycorp',5,'sec')",
                 "Insert Into t_weixin_qyusers(FUserID,FAppID,FBoundERPItemID) Values('zhangsan','paycorp',1)",
                 "Insert Into t_WeiXin_Scheme(FSchemeID,FAppID,FAgentID,FContent) Values('gz_pay_notify_职员工资','paycorp',5,'text:text:[FEmpName]，5月实发[基本工资]元[@Company')")
            Dim Pay As Form = OpenPay(D)
            Try
                ' SMS: each row's number and text; a NULL field (李四's FSex, FBank) leaves its placeholder empty.
                Assert.Contains(Click(Pay, "发送短信通知"), Function(m) m.Contains("短信发送完毕"))
                ' Ordering by FMobile puts 张三's row first in the compared string.
                Dim Sms As DataTable = D.Cnn.GetDataTable("Select FMobile,FContent from t_SMS_Send Order by FMobile")
                ' 李四's NULL FSex and FBank leave "()" and nothing after 元.
                Assert.Equal("13800000001 张三(男)5月基本工资6000元工行|13800000002 李四()5月基本工资4000元", String.Join("|", Sms.Rows.Cast(Of DataRow)().Select(Function(r) r(0) & " " & r(1))))
                ' WeChat: only the bound employee, sent at once through the API; a lone "[" stays as it is.
                Assert.Contains(Click(Pay, "发送微信通知"), Function(m) m.Contains("成功发送1人的微信！"))
                Assert.Equal(1, Corp.Messages.Count)
                ' The API message carries the content without the "text:text:" prefix that the
                ' scheme and the queued row keep.
                Assert.Contains("""content"":""张三，5月实发6000元[@Company""", Corp.Messages(0))
                Assert.Contains("""touser"":""zhangsan""", Corp.Messages(0))
                ' With the sending service the notice is queued as a text template instead.
                D.Cnn.Execute("Update t_weixin Set FSenderAgent='service'")
                Click(Pay, "发送微信通知")
                ' The count stays at 1, showing the second send queued rather than posted.
                Assert.Equal(1, Corp.Messages.Count)
                Assert.Equal("zhangsan text:text:张三，5月实发6000元[@Company", D.Value("Select FToWXUserID + ' ' + FContent from t_WeiXin_New"))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DetailReportsAndMonthTotalOpenWithThePeriod()
        Using D As New Db
            ' May has piece-rate 100, time-rate 50, a 10 reward (奖励) and a 20 penalty (惩处). The
            ' June 200 piece-rate falls outside the period. FactPay copies gz_01, so the month
            ' total is 6000 + 4000 = 10000.
            Seed(D, "Insert Into Bill_EmpPieceDayReport_Base(FBillID,FDate,FCheck1) Values(1,'2024-05-10',1)",
                 "Insert Into Bill_EmpPieceDayReport_Base(FBillID,FDate,FCheck1) Values(2,'2024-06-10',1)",
                 "Insert Into Bill_EmpPieceDayReport_Detail(FBillID,FEmpID,FMoney) Values(1,1,100)",
                 "Insert Into Bill_EmpPieceDayReport_Detail(FBillID,FEmpID,FMoney) Values(2,1,200)",
                 "Insert Into Bill_EmpTimeDayReport_Base(FBillID,FDate,FCheck1) Values(1,'2024-05-11',1)",
                 "Insert Into Bill_EmpTimeDayReport_Detail(FBillID,FEmpID,FMoney) Values(1,1,50)",
                 "Insert Into Bill_EmpRewardsAndPunishment_Base(FBillID,FDate,FCheck1,FKind) Values(1,'2024-05-12',1,'奖励')",
                 "Insert Into Bill_EmpRewardsAndPunishment_Base(FBillID,FDate,FCheck1,FKind) Values(2,'2024-05-13',1,'惩处')",
                 "Insert Into Bill_EmpRewardsAndPunishment_Detail(FBillID,FEmpID,FMoney) Values(1,1,10)",
                 "Insert Into Bill_EmpRewardsAndPunishment_Detail(FBillID,FEmpID,FMoney) Values(2,1,20)",
                 "Update gz_pay Set gz_FactPay=gz_01")
            Dim Pay As Form = OpenPay(D)
            Try
                Dim Shown As New List(Of String)
                Dim Read As Action(Of Form) = Sub(f As Form)
                                                  Dim g As DataGridView = Db.Find(Of DataGridView)(f, "Grid")
                                                  ' Each report's caption is recorded with the last
                                                  ' cell of every grid row. Closing the form ends that
                                                  ' Click's Drive.
                                                  Shown.Add(f.Text & ":" & String.Join(",", g.Rows.Cast(Of DataGridViewRow)().Select(Function(r) r.Cells(r.Cells.Count - 1).Value & "")))
                                                  f.Close()
                                              End Sub
                For Each Text As String In {"查看计件工资明细", "查看计时工资明细", "查看员工奖励明细表", "查看员工惩处明细表", "月度工资汇总表"}
                    Click(Pay, Text, Read)
                Next
                ' ".00" is dropped so amounts compare as integers. Rewards and penalties share one
                ' report caption but show 10 and 20 separately, and the June 200 never appears.
                Assert.Equal({"计件工资明细:100", "计时工资明细:50", "员工奖惩明细表:10", "员工奖惩明细表:20", "月度工资汇总表:10000"}, Shown.Select(Function(s) s.Replace(".00", "")).ToArray())
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub
End Class
