Imports Xunit

' Payroll set-up through EasyRSGZ as frmMain calls it (工资方案管理, 工资方案分配, 标准工资设置, 月度工资, the tax
' report parameters and the month-end day), each job's result read back through a second connection or by its
' reader; and the right and edition gates before them.
Public Class PaySetupTests
    Private Shared Sub Exec(ByVal D As Db, ByVal ParamArray Sqls() As String)
        For Each Sql As String In Sqls
            D.Cnn.Execute(Sql)
        Next
    End Sub

    ' Scheme 1 职员工资 with 基本工资, 岗位工资 and 应发工资 = their sum.
    Private Shared Sub Scheme(ByVal D As Db)
        ' These gz_column inserts name no columns, so the values rely on the table's column order,
        ' the same order PayMgrTests lists explicitly: FProjID through FColumnExpression.
        Exec(D, "Insert Into gz_Projects(FProjID,FProjName,FIndex) Values(1,'职员工资',1)",
             "Insert Into gz_column Values(1,'gz_01','基本工资','',2,1,1,0,1,'')",
             "Insert Into gz_column Values(1,'gz_02','岗位工资','',2,1,1,0,2,'')",
             "Insert Into gz_column Values(1,'gz_03','应发工资','',2,1,0,0,3,'[基本工资]+[岗位工资]')")
    End Sub

    Private Shared Function SignIn(ByVal D As Db, ByVal User As String) As EasyRSGZ.EasyRSGZ
        PayMgrTests.SignIn(User)
        Dim RSGZ As New EasyRSGZ.EasyRSGZ
        RSGZ.Connection = D.Cnn
        ' The user id is looked up by name, so the second user in a test receives whatever FID
        ' that row was given.
        RSGZ.UserID = D.Cnn.GetSingleValue("Select FID from t_User Where FName='" & User & "'")
        Return RSGZ
    End Function

    Private Shared Sub Click(ByVal f As Control, ByVal Name As String)
        Db.Find(Of Button)(f, Name).PerformClick()
    End Sub

    Private Shared Function Grid(ByVal f As Control) As Easy.Win.EasyGrid
        Return Db.Find(Of Easy.Win.EasyGrid)(f, "EasyGrid1")
    End Function

    Private Shared Function Opened(ByVal Name As String) As Form
        ' FirstOrDefault returns Nothing when no form has that name, which is how a cancelled
        ' month choice shows up.
        Return Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f.Name = Name)
    End Function

    ' 月度工资: Pick picks the month in the selection window (or cancels); returns the frmPayMgr opened, if any.
    Private Shared Function MonthPay(ByVal RSGZ As EasyRSGZ.EasyRSGZ, ByVal Pick As Action(Of Form)) As Form
        ' Pick sees only the month and scheme choice. Any other window opened during PayMgr is
        ' left alone.
        Db.Drive(Sub() RSGZ.PayMgr(), Sub(f As Form)
                                          If f.Name = "frmMonthPayProjSel" Then Pick(f)
                                      End Sub)
        Return Opened("frmPayMgr")
    End Function

    Private Shared Sub MenuClick(ByVal f As Form, ByVal Menu As String, ByVal Text As String)
        ' Same lookup as PayMgrTests.MenuItem, with the click folded in.
        Dim Top As ToolStripMenuItem = Db.Find(Of MenuStrip)(f, "C1MainMenu1").Items.OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = Menu)
        Top.ShowDropDown()
        Dim Item As ToolStripItem = Top.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = Text)
        Top.HideDropDown()
        Item.PerformClick()
    End Sub

    <Fact>
    Public Sub SchemeColumnsAreWhatTheMonthShows()
        Using D As New Db
            Dim RSGZ = SignIn(D, "Admin")
            Dim Msgs = Db.Drive(Sub() RSGZ.ProjectMgr(),
                Sub(f As Form)
                    If f.Name <> "frmGzColumn" Then Exit Sub
                    Dim G = Grid(f)
                    ' 临时工资 is added first and 职员工资 second. Rows 1 and 2 in the checks below show
                    ' 职员工资 becomes FProjID 2, is renamed 员工工资, and 临时工资 is the one deleted.
                    For Each Name As String In {"临时工资", "职员工资"}
                        Db.Find(Of TextBox)(f, "txtProjName").Text = Name
                        Click(f, "btnAddProj")
                    Next
                    For Each c In {"基本工资", "岗位工资", "应发工资", "备注"}
                        ' 备注 is added through the text-column button. It gets gz_101 and FDataType
                        ' 1, while the numeric columns get gz_01 to gz_03 and type 2.
                        Click(f, If(c = "备注", "btnAddTextCol", "btnAddCol"))
                        G(G.Row, "FColumnDesc") = c
                    Next
                    ' Row indexes follow the order added: 0 基本工资, 1 岗位工资, 2 应发工资, 3 备注.
                    G(2, "FColumnExpression") = "[基本工资]+[岗位工资]"
                    G(2, "FAllowEdit") = 0
                    G(3, "FVisible") = 0
                    G(1, "FColumnCaption") = "岗位津贴"
                    G.Row = 1
                    ' Moving row 1 up puts 岗位工资 before 基本工资, as the FIndex order checked below
                    ' shows.
                    Click(f, "btnUp")
                    Db.Find(Of TextBox)(f, "txtProjName").Text = "员工工资"
                    Click(f, "btnRenameProj")
                    Dim cmb = Db.Find(Of ComboBox)(f, "cmbProj")
                    cmb.SelectedIndex = 0
                    ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, which
                    ' WinForms raises only for user changes. The handler is invoked through
                    ' reflection so the form switches to the scheme at index 0 before deleting it.
                    f.GetType().GetMethod("cmbProj_SelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(f, {cmb, EventArgs.Empty})
                    Click(f, "btnDelProj")
                    f.Close()
                End Sub)
            Assert.Contains(Msgs, Function(m) m.Contains("确定要删除工资方案【临时工资】吗？"))
            ' A second connection reads what the form committed, independent of the connection the
            ' form used.
            Using C = D.Connect()
                Assert.Equal("1|员工工资", C.GetSingleValue("Select count(*) from gz_Projects") & "|" & C.GetSingleValue("Select FProjName from gz_Projects Where FProjID=2"))
                Dim Cols = C.GetDataTable("Select FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FColumnExpression from gz_column Where FProjID=2 Order by FIndex").Rows.Cast(Of DataRow)().Select(Function(r) String.Join(",", r.ItemArray.Select(Function(v) CStr(v)))).ToArray()
                ' CStr turns the bit columns into True and False. The empty caption and expression
                ' end each row with a comma.
                Assert.Equal({"gz_02,岗位工资,岗位津贴,2,True,True,", "gz_01,基本工资,,2,True,True,", "gz_03,应发工资,,2,True,False,[基本工资]+[岗位工资]", "gz_101,备注,,1,False,True,"}, Cols)
            End Using
            ' The month is inserted directly, so OK alone picks it without 新建月份.
            Exec(D, "Insert Into gz_projects_pay Values(2,2026,10,0)")
            Dim Pay = MonthPay(RSGZ, Sub(f) Click(f, "btnOK"))
            Try
                Dim G = Grid(Pay)
                ' The first ten grid columns are skipped; only the scheme's columns after them are
                ' compared. Numeric columns get a sum footer, the text column none, and the
                ' caption shows the description when FColumnCaption is empty.
                Dim Shown = Enumerable.Range(10, G.Cols.Count - 10).Select(Function(i) G.Cols(i).Caption & ":" & G.Cols(i).Visible & ":" & G.Cols(i).AllowEditing & ":" & G.Cols(i).Footer1 & ":" & G.Cols(i).Expression).ToArray()
                Assert.Equal({"岗位津贴:True:True:sum:", "基本工资:True:True:sum:", "应发工资:True:False:sum:[基本工资]+[岗位工资]", "备注:False:True::"}, Shown)
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AssignedEmployeesStartTheNewMonthWithTheirStandardPay()
        Using D As New Db
            Scheme(D)
            For i As Integer = 1 To 4
                Exec(D, "Insert Into t_Employee(FCode,FName,FParentID) Values('E00" & i & "','员工" & i & "',0)")
            Next
            Dim RSGZ = SignIn(D, "Admin")
            Db.Drive(Sub() RSGZ.ProjDistribute(),
                Sub(f As Form)
                    If f.Name <> "frmDistributeProj" Then Exit Sub
                    Dim lst = Db.Find(Of ListBox)(f, "lstEmp")
                    ' The first three employees are assigned, then the second in the assigned list
                    ' is removed, leaving ids 1 and 3.
                    For i As Integer = 0 To 2
                        lst.SetSelected(i, True)
                    Next
                    Click(f, "btnAdd")
                    Db.Find(Of ListBox)(f, "lstProjEmp").SetSelected(1, True)
                    Click(f, "btnRemove")
                    f.Close()
                End Sub)
            Assert.Equal("1,3", String.Join(",", D.Connect().GetDataTable("Select FEmpID from gz_pay_standard Where FProjID=1 Order by FEmpID").Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0)))))
            ' 标准工资设置 (modeless): 基本工资 and 岗位工资 typed, 应发工资 computed, saved.
            RSGZ.StandardPayMgr()
            Dim Std = Opened("frmStandardPayInput")
            Try
                Dim G = Grid(Std)
                ' Row 0 is employee 1 at 3000 + 500 = 3500. Row 1 is employee 3 with only 4000, so
                ' its gz_02 stays NULL.
                G(0, "gz_01") = 3000 : G(0, "gz_02") = 500
                G(1, "gz_01") = 4000
                Assert.Contains(Db.Drive(Sub() Click(Std, "btnSave"), Nothing), Function(m) m.Contains("保存成功"))
            Finally
                Std.Close()
            End Try
            Assert.Equal(3500D, CDec(D.Value("Select gz_03 from gz_pay_standard Where FEmpID=1")))
            ' 月度工资: a new month 2026-11, then 添加人员 takes the assigned employees with their standard pay.
            Dim Pay = MonthPay(RSGZ, Sub(f)
                                         Db.Find(Of NumericUpDown)(f, "nudYear").Value = 2026
                                         Db.Find(Of NumericUpDown)(f, "nudMonth").Value = 11
                                         Click(f, "btnNewMonth")
                                         Click(f, "btnOK")
                                     End Sub)
            Try
                Db.Drive(Sub() MenuClick(Pay, "数据(&E)", "添加人员"), Sub(f As Form)
                                                                      ' Confirming the selection window with its default
                                                                      ' choice adds the assigned employees.
                                                                      If f.Name = "frmBaseSelect" Then CallByName(f, "ClickButton", CallType.Method, "cmdOK")
                                                                  End Sub)
                ' NULL prints as empty and numbers without decimals. That gives employee 3
                ' "4000::4000": no 岗位工资, with 应发工资 still 4000.
                Assert.Equal("1:3000:500:3500|3:4000::4000", String.Join("|", D.Connect().GetDataTable("Select FEmpID,gz_01,gz_02,gz_03 from gz_pay Where FProjID=1 And FYear=2026 And FMonth=11 Order by FEmpID").Rows.Cast(Of DataRow)().Select(Function(r) String.Join(":", r.ItemArray.Select(Function(v) If(IsDBNull(v), "", CDec(v).ToString("0")))))))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub MonthChoiceOpensThatMonthOrNothing()
        Using D As New Db
            Scheme(D)
            ' Scheme 1 has month 2026-10 and scheme 2 has 2026-9, so the selection grid holds more
            ' than one row.
            Exec(D, "Insert Into gz_Projects Values(2,'临时工资',2)", "Insert Into gz_projects_pay Values(1,2026,10,0)", "Insert Into gz_projects_pay Values(2,2026,9,0)")
            Dim RSGZ = SignIn(D, "Admin")
            ' Cancelling opens no pay screen.
            Assert.Null(MonthPay(RSGZ, Sub(f) Click(f, "btnCancel")))
            For Each Month As Integer In {11, 10}
                Dim Pay = MonthPay(RSGZ, Sub(f)
                                             Db.Find(Of NumericUpDown)(f, "nudYear").Value = 2026
                                             Db.Find(Of NumericUpDown)(f, "nudMonth").Value = Month
                                             ' November is created with 新建月份. October already
                                             ' exists and is picked as grid row 1.
                                             If Month = 11 Then Click(f, "btnNewMonth") Else Grid(f).Row = 1
                                             Click(f, "btnOK")
                                         End Sub)
                Assert.Equal("2026年" & Month & "月份工资数据管理－职员工资", Pay.Text)
                Pay.Close()
            Next
            ' Exactly one row for 2026-11 shows 新建月份 created the month once.
            Assert.Equal(1L, CLng(D.Value("Select count(*) from gz_projects_pay Where FProjID=1 And FYear=2026 And FMonth=11")))
        End Using
    End Sub

    <Fact>
    Public Sub TaxParametersAndMonthEndDayAreReadBack()
        Using D As New Db
            Scheme(D)
            Dim RSGZ = SignIn(D, "Admin")
            Db.Drive(Sub() RSGZ.ParaSet(), Sub(f As Form)
                                               Db.Find(Of ComboBox)(f, "cmbBind3").SelectedValue = "gz_03"
                                               Db.Find(Of TextBox)(f, "txtUDF2").Text = "5000"
                                               Db.Find(Of TextBox)(f, "txtFormula1").Text = "[应发工资]-5000"
                                               Db.Find(Of ComboBox)(f, "cmbItem").SelectedValue = "gz_01"
                                               Click(f, "btnOK")
                                           End Sub)
            ' Each pair is key=value. The unset 减费用额 key is stored as an empty string, and Split
            ' on "=" leaves "" for it.
            For Each Pair In {"个税绑定字段-1-扣缴所得税=gz_03", "个税绑定字段-1-减费用额UDF=5000", "个税绑定字段-1-减费用额=", "个税公式-1-应纳税所得额公式=[应发工资]-5000", "个税公式-1-参与计算项目=gz_01"}
                Assert.Equal(Pair.Split("="c)(1), D.Value("Select FValue from t_r_syspara Where FKey='" & Pair.Split("="c)(0) & "'"))
            Next
            Dim Shown As String = ""
            Db.Drive(Sub() RSGZ.ParaSet(), Sub(f As Form)
                                               ' On reopening, the combo shows the description 应发工资
                                               ' for the stored value gz_03.
                                               Shown = Db.Find(Of ComboBox)(f, "cmbBind3").Text & "|" & Db.Find(Of TextBox)(f, "txtFormula1").Text
                                               f.Close()
                                           End Sub)
            Assert.Equal("应发工资|[应发工资]-5000", Shown)
            ' 月末统计日 25: November's period is 10-26 … 11-25 for the period dates.
            Db.Drive(Sub() RSGZ.PeriodDaySet(), Sub(f As Form)
                                                    Db.Find(Of NumericUpDown)(f, "nudDay").Value = 25
                                                    Click(f, "btnOK")
                                                End Sub)
            ' EasyWhere reads the month-end day on its own connection, which is closed afterwards.
            Dim W As New Easy.Win.EasyWhere.EasyWhere With {.Connection = D.Connect()}
            Assert.Equal("2026-10-26|2026-11-25", Format(W.GetPeriodStartDate(2026, 11), "yyyy-MM-dd") & "|" & Format(W.GetPeriodEndDate(2026, 11), "yyyy-MM-dd"))
            W.Connection.Close()
        End Using
    End Sub

    <Fact>
    Public Sub RightAndEditionGatesRefuse()
        Using D As New Db
            Exec(D, "Insert Into t_User(FName,FPwd,FIsAdmin,FDisabled) Values('clerk','',0,0)", "Insert Into t_CustomFunctions Values('工资方案管理',1)")
            Dim RSGZ = SignIn(D, "clerk")
            Dim Forms As New List(Of String)
            Dim Note As Action(Of Form) = Sub(f)
                                              Forms.Add(f.Name)
                                              f.Close()
                                          End Sub
            ' Assert.Contains on a message list needs an exact element, trailing space included.
            ' Each refusal is checked in gate order: right, then administrator, then a defined
            ' scheme.
            Assert.Contains("对不起，您没有此操作权限！ ", Db.Drive(Sub() RSGZ.ProjectMgr(), Note))
            Assert.Contains("对不起，只有系统管理员才能执行此操作！ ", Db.Drive(Sub() RSGZ.ProjDistribute(), Note))
            Assert.Contains("没有定义工资方案！ ", Db.Drive(Sub() RSGZ.StandardPayMgr(), Note))
            ' With the right granted and a scheme defined, only the edition gate is left for the
            ' next calls.
            Exec(D, "Insert Into t_UserRight Values(2,'工资方案管理')", "Insert Into gz_Projects Values(1,'职员工资',1)")
            Try
                ' RegisterAttachKey is shared static state. It is reset in Finally so other tests
                ' don't inherit the "人事" edition.
                Easy.Win.EasyUser.EasyUser.RegisterAttachKey = "人事"
                For Each Job As Action In New Action() {AddressOf RSGZ.ProjectMgr, AddressOf RSGZ.StandardPayMgr}
                    Assert.Contains("对不起，您没有购买此模块！ ", Db.Drive(Job, Note))
                Next
                ' Note records every form that opens, so an empty list shows all the refusals came
                ' before any window.
                Assert.Empty(Forms)
            Finally
                Easy.Win.EasyUser.EasyUser.RegisterAttachKey = ""
            End Try
            ' With the key cleared, ProjectMgr gets past every gate and frmGzColumn is the one
            ' form recorded.
            Db.Drive(Sub() RSGZ.ProjectMgr(), Note)
            Assert.Equal({"frmGzColumn"}, Forms.ToArray())
        End Using
    End Sub
End Class
