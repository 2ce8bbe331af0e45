Imports Xunit
Imports System.Reflection

' The jobs of 月度工资 (frmPayMgr as EasyRSGZ.PayMgr opens it, PayMgrTests.Open), each read back through a second
' connection: load and departments, typed cells, adding and removing employees, approval, the query and the
' batch change, and the rights.
Public Class PayMgrJobsTests
    Private Shared Function GridOf(ByVal Pay As Form) As Easy.Win.EasyGrid
        Return Db.Find(Of Easy.Win.EasyGrid)(Pay, "EasyGrid1")
    End Function
    ''' <summary>
    ''' Reads a status panel by item Name; for an unknown name Items returns Nothing and .Text
    ''' throws.
    ''' </summary>
    Private Shared Function Status(ByVal Pay As Form, ByVal Name As String) As String
        Return Db.Find(Of StatusStrip)(Pay, "StatusStrip1").Items(Name).Text
    End Function
    ''' <summary>
    ''' Unlike PayDataTests.Pay1, this also filters FProjID=1. When no row matches, the result is
    ''' Nothing, which the deletion check relies on.
    ''' </summary>
    Private Shared Function Pay5(ByVal D As Db, ByVal Emp As Integer, ByVal Col As String) As Object
        Return D.Value("Select " & Col & " from gz_pay Where FYear=2024 And FMonth=5 And FProjID=1 And FEmpID=" & Emp)
    End Function
    ' Types Text into the grid cell (Row, FieldName) as a user does: edit, then commit.
    Private Shared Sub Type(ByVal Grid As Easy.Win.EasyGrid, ByVal Row As Integer, ByVal FieldName As String, ByVal Text As String)
        ' Cells are edited through the grid's inner DataGridView named View. The index from
        ' Grid.Cols.IndexOf is used directly as the view's cell index, so both must list the
        ' columns in the same order.
        Dim V As DataGridView = Db.Find(Of DataGridView)(Grid, "View")
        V.CurrentCell = V.Rows(Row).Cells(Grid.Cols.IndexOf(FieldName))
        ' BeginEdit returns False for a read-only cell, so a locked column fails here rather than
        ' silently not saving.
        Assert.True(V.BeginEdit(True))
        V.EditingControl.Text = Text
        ' EndEdit commits the text as leaving the cell would, and the tests then find the value
        ' already in the table.
        V.EndEdit()
    End Sub

    <Fact>
    Public Sub LoadListsSchemeDepartmentsSumsAndRefreshes()
        Using D As New Db
            PayMgrTests.Seed(D)
            PayMgrTests.SignIn()
            Dim Pay As Form = PayMgrTests.Open(D, 2024, 5, 1)
            Try
                Dim Tree As TreeView = Db.Find(Of TreeView)(Pay, "BasicNodeTreeView1")
                ' The first root is scheme 1, and its children are departments, in the order
                ' asserted.
                Dim Root As TreeNode = Tree.Nodes(0)
                Assert.Equal("职员工资", Root.Text)
                Assert.Equal({"生产部", "销售部"}, Root.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text).ToArray())
                Dim Grid = GridOf(Pay)
                ' The count covers both seeded employees.
                Assert.Equal("人数:2", Status(Pay, "stbCount"))
                Assert.False(Grid.Cols("FEmpID").Visible)
                Dim Footer As DataGridView = Db.Find(Of DataGridView)(Grid, "Footer")
                ' Footer row 0 holds column totals; 7000 is gz_01 summed over the two rows.
                Assert.Equal(7000D, CDec(Footer.Rows(0).Cells(Grid.Cols.IndexOf("gz_01")).Value))
                ' A department shows only its employees.
                Tree.SelectedNode = Root.Nodes(1)
                Assert.Equal(1, Grid.Rows.Count)
                Assert.Equal("李四", Grid(0, "FEmpName"))
                Assert.Equal("部门=销售部", Status(Pay, "stbHelp"))
                ' 刷新 reads again what another client wrote.
                D.Cnn.Execute("Update gz_pay Set gz_01=4100 Where FEmpID=2")
                PayMgrTests.MenuClick(Pay, "查看(&V)", "刷新(&R)")
                ' Row 0 is still 李四, so the department filter survives 刷新.
                Assert.Equal(4100D, CDec(Grid(0, "gz_01")))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub TypedAmountIsSavedAtOnceAlsoAfterARecalculation()
        Using D As New Db
            PayMgrTests.Seed(D)
            PayMgrTests.SignIn()
            Dim Pay As Form = PayMgrTests.Open(D, 2024, 5, 1)
            Try
                Dim Grid = GridOf(Pay)
                ' No save command follows: the typed value reaches gz_pay on commit.
                Type(Grid, 0, "gz_01", "3500")
                Assert.Equal(3500D, CDec(Pay5(D, 1, "gz_01")))
                ' The row's 应发工资 follows at once on screen, and 重新计算 writes it.
                Assert.Equal(3500D, CDec(Grid(0, "gz_03")))
                ' The table's gz_03 is asserted only after 重新计算 has run.
                Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "数据(&E)", "重新计算"), Nothing)
                Assert.Equal(3500D, CDec(Pay5(D, 1, "gz_03")))
                ' A decimal typed on the second row must pass without any message and be stored
                ' exactly.
                Dim Msgs = Db.Drive(Sub() Type(Grid, 1, "gz_02", "88.5"), Nothing)
                Assert.Empty(Msgs)
                Assert.Equal(88.5D, CDec(Pay5(D, 2, "gz_02")))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub AddsTheSchemesEmployeesAndRemovesThemAfterConfirming()
        Using D As New Db
            PayMgrTests.Seed(D)
            ' 赵六's FLZDate, 2024-04-15, is before May 2024, so the add list leaves him out even
            ' though he has a standard row.
            D.Cnn.Execute("Insert Into t_Employee(FCode,FName,FParentID,FLZDate) Values('E004','赵六',2,'2024-04-15')")
            ' Employee 3 (王五) has standard values for both a number column (gz_01) and a text
            ' column (gz_101), which the add copies.
            D.Cnn.Execute("Insert Into Gz_pay_Standard(FProjID,FEmpID,gz_01,gz_101) Values(1,3,5000,'一级')")
            D.Cnn.Execute("Insert Into Gz_pay_Standard(FProjID,FEmpID,gz_01) Values(1,4,6000)")
            PayMgrTests.SignIn()
            Dim Pay As Form = PayMgrTests.Open(D, 2024, 5, 1)
            Try
                Dim Listed As String() = Nothing
                Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "数据(&E)", "添加人员"),
                         Sub(f As Form)
                             If f.Name <> "frmBaseSelect" Then Exit Sub
                             Dim S = CType(f, Easy.Win.FrameworkForm)
                             ' Listed captures what the picker offered before every row is ticked
                             ' through FSelected.
                             Listed = S.Table.Rows.Cast(Of DataRow)().Select(Function(r) CStr(r("FName"))).ToArray()
                             For Each r As DataRow In S.Table.Rows
                                 r("FSelected") = True
                             Next
                             S.ClickButton("cmdOK")
                         End Sub)
                ' 赵六 left before the period, 张三 and 李四 are in already.
                Assert.Equal({"王五"}, Listed)
                ' Worked: 5000 and 一级 come from the standard row, and FDeptID is set to 1.
                Assert.Equal("5000|一级|1", CDec(Pay5(D, 3, "gz_01")).ToString("0") & "|" & Pay5(D, 3, "gz_101") & "|" & Pay5(D, 3, "FDeptID"))
                Dim Grid = GridOf(Pay)
                Assert.Equal(3, Grid.Rows.Count)
                ' FindRow locates FEmpID 3 from row 0, and setting Row makes 王五 the row that 删除人员
                ' removes.
                Grid.Row = Grid.FindRow(3, 0, "FEmpID")
                Dim Msgs = Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "数据(&E)", "删除人员"), Nothing)
                ' The confirmation is shown, and the row count below shows that the deletion went
                ' ahead.
                Assert.Contains(Msgs, Function(m) m.Contains("确定删除选中人员的工资数据？"))
                Assert.Equal(2L, CLng(D.Value("Select count(*) from gz_pay Where FYear=2024 And FMonth=5")))
                Assert.Null(Pay5(D, 3, "FEmpID"))
                ' 删除全部人员 clears only the open period: May drops to 0 while the June row remains.
                Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "数据(&E)", "删除全部人员"), Nothing)
                Assert.Equal(0L, CLng(D.Value("Select count(*) from gz_pay Where FYear=2024 And FMonth=5")))
                Assert.Equal(1L, CLng(D.Value("Select count(*) from gz_pay Where FYear=2024 And FMonth=6")))
                Assert.Equal("人数:0", Status(Pay, "stbCount"))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    ' 审核 with a 结余 (gz_Less) column: an earlier unchecked month refuses, a cancelling OnCheckPayData subscriber
    ' rolls everything back, then the approval carries the balance into standard pay and June; 弃审 undoes it.
    <Fact>
    Public Sub CheckCarriesTheBalanceAndUnCheckUndoesIt()
        Using D As New Db
            PayMgrTests.Seed(D)
            For Each Sql As String In {
                "Insert Into gz_column(FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FIndex,FColumnExpression) Values(1,'gz_Less','结余','',2,1,1,0,4,'')",
                "Update gz_pay Set gz_Init=50,gz_Less=120 Where FEmpID=1",
                "Insert Into Gz_pay_Standard(FProjID,FEmpID,gz_Init,gz_Less,gz_ShouldPay,gz_FactPay) Values(1,1,50,100,1000,900)",
                "Insert Into gz_projects_pay(FProjID,FYear,FMonth,FCheck) Values(1,2024,4,0)",
                "Insert Into gz_projects_pay(FProjID,FYear,FMonth,FCheck) Values(1,2024,6,0)",
                "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,gz_Init,gz_Less,gz_ShouldPay,gz_FactPay) Values(2024,6,1,1,50,100,1000,900)",
                "Insert Into t_r_syspara(FKey,FValue) Values('1-16-Visible','1')"}
                D.Cnn.Execute(Sql)
            Next
            PayMgrTests.SignIn()
            Dim Pay As Form = PayMgrTests.Open(D, 2024, 5, 1)
            Dim RSGZ As New EasyRSGZ.EasyRSGZ
            Dim Seen As New List(Of Integer)
            Dim Veto As EasyRSGZ.EventHandler.OnCheckPayDataEventHandler = Sub(s, e)
                                                                                 Seen.Add(e.ProjID)
                                                                                 e.Cancel = True
                                                                             End Sub
            ' Reads gz_Init, gz_Less and gz_ShouldPay of employee 1 from the given table and
            ' filter, and joins them rounded, e.g. '50|100|1000'.
            Dim Balance = Function(From As String) String.Join("|", {"gz_Init", "gz_Less", "gz_ShouldPay"}.Select(Function(c) CDec(D.Value("Select " & c & " from " & From & " And FEmpID=1")).ToString("0")))
            Dim Standard As Func(Of String) = Function() Balance("Gz_pay_Standard Where FProjID=1")
            Dim June As Func(Of String) = Function() Balance("gz_pay Where FMonth=6")
            ' Abs maps a stored -1 or 1 to 1, so May() is 1 when approved and 0 otherwise.
            Dim May As Func(Of Integer) = Function() Math.Abs(CInt(D.Value("Select FCheck from gz_projects_pay Where FYear=2024 And FMonth=5")))
            ' A read command that a host adds (Category "User:").
            RSGZ.AddReadDataType(Pay, 20, "读入补贴")
            Try
                ' April exists and is unchecked, so approving May is refused and May stays 0.
                Dim Msgs = Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "审核(&C)", "审核"), Nothing)
                Assert.Contains(Msgs, Function(m) m.Contains("2024年4月份的工资还没有审核，请先将其审核！"))
                Assert.Equal(0, May())
                D.Cnn.Execute("Update gz_projects_pay Set FCheck=1 Where FMonth=4")
                ' The subscriber sees scheme 1 and cancels, so the standard pay must stay
                ' unchanged too.
                AddHandler RSGZ.EventHandler.OnCheckPayData, Veto
                Msgs = Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "审核(&C)", "审核"), Nothing)
                ' Removed right after the vetoed approval so the next one goes through; Finally
                ' removes it again if an assertion fails first.
                RemoveHandler RSGZ.EventHandler.OnCheckPayData, Veto
                Assert.Equal({1}, Seen.ToArray())
                Assert.DoesNotContain(Msgs, Function(m) m.Contains("审核成功"))
                Assert.Equal(0, May())
                Assert.Equal("50|100|1000", Standard())
                Msgs = Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "审核(&C)", "审核"), Nothing)
                Assert.Contains(Msgs, Function(m) m.Contains("审核成功！"))
                Assert.Equal(1, May())
                ' Worked: May has gz_Init 50 and gz_Less 120, a change of 70. Approval sets
                ' gz_Init to 120 and adds 70 to gz_Less (100 → 170) and to gz_ShouldPay (1000 →
                ' 1070), in the standard pay and in June's row alike.
                Assert.Equal("120|170|1070", Standard())
                Assert.Equal("120|170|1070", June())
                Dim Grid = GridOf(Pay)
                ' Approved data is read-only, and 添加人员, a built-in read and the host's 读入补贴 are
                ' all disabled.
                Assert.False(Grid.AllowEditing)
                For Each Cmd As String In {"添加人员", "读入出差天数", "读入补贴"}
                    Assert.False(PayMgrTests.MenuItem(Pay, "数据(&E)", Cmd).Enabled, Cmd)
                Next
                ' 弃审 restores 50|100|1000 in both tables and allows editing again.
                Msgs = Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "审核(&C)", "弃审"), Nothing)
                Assert.Contains(Msgs, Function(m) m.Contains("反审核成功！"))
                Assert.Equal(0, May())
                Assert.Equal("50|100|1000", Standard())
                Assert.Equal("50|100|1000", June())
                Assert.True(Grid.AllowEditing)
                Assert.True(PayMgrTests.MenuItem(Pay, "数据(&E)", "读入补贴").Enabled)
            Finally
                RemoveHandler RSGZ.EventHandler.OnCheckPayData, Veto
                Pay.Close()
            End Try
        End Using
    End Sub

    ' 查找 (filter and order, kept for the next opening), 全部修改 by formula, 表格设置, 人员定位 and 查看人员资料.
    <Fact>
    Public Sub FindChangeAllGridSetLocateAndEmployeeCard()
        Using D As New Db
            PayMgrTests.Seed(D)
            ' A third row, employee 3 (王五) with 基本工资 5000, so the filter keeps two rows.
            D.Cnn.Execute("Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,gz_01) Values(2024,5,1,3,1,5000)")
            PayMgrTests.SignIn()
            Dim Pay As Form = PayMgrTests.Open(D, 2024, 5, 1)
            Try
                Dim Grid = GridOf(Pay)
                Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "查看(&V)", "查找(&F)"),
                         Sub(f As Form)
                             If f.Name <> "frmWhere" Then Exit Sub
                             Dim G As DataGridView = Db.Find(Of DataGridView)(f, "grdFields")
                             For Each r As DataGridViewRow In G.Rows
                                 ' Conditions are written into the field grid by caption: 基本工资 >=
                                 ' 3500, and 工号 in descending order.
                                 If CStr(r.Cells("FCaption").Value) = "基本工资" Then r.Cells("FCompare").Value = ">=" : r.Cells("FValue").Value = "3500"
                                 If CStr(r.Cells("FCaption").Value) = "工号" Then r.Cells("FOrder").Value = "降序"
                             Next
                             Db.Find(Of Button)(f, "btnOK").PerformClick()
                         End Sub)
                ' Under descending 工号, 王五 comes before 李四, and 张三 is filtered out.
                Assert.Equal("王五|李四", Grid(0, "FEmpName") & "|" & Grid(1, "FEmpName"))
                Assert.Equal(2, Grid.Rows.Count)
                Assert.Equal("基本工资>=3500", Status(Pay, "stbHelp"))
                Assert.Equal("排序:工号(降序)", Status(Pay, "stbOrderBy"))
                ' 全部修改: 计件工资 = 基本工资*0.1 for the rows shown.
                Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "数据(&E)", "全部修改"),
                         Sub(f As Form)
                             If f.Name <> "frmChangeAll" Then Exit Sub
                             Dim cmb As ComboBox = Db.Find(Of ComboBox)(f, "cmbColumn")
                             cmb.SelectedValue = "gz_02"
                             Db.Find(Of TextBox)(f, "txtValue").Text = "[基本工资]*0.1"
                             Db.Find(Of CheckBox)(f, "chkExpression").Checked = True
                             Db.Find(Of Button)(f, "btnOK").PerformClick()
                         End Sub)
                ' Worked: the formula runs per shown row, 5000*0.1 = 500 for 王五 and 400 for 李四.
                ' 张三, hidden by the filter, keeps NULL.
                Assert.Equal(500D, CDec(Pay5(D, 3, "gz_02")))
                Assert.Equal(400D, CDec(Pay5(D, 2, "gz_02")))
                Assert.True(IsDBNull(Pay5(D, 1, "gz_02")))
                ' 表格设置 opens the grid settings once.
                Dim Opened As New List(Of String)
                Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "查看(&V)", "表格设置"), Sub(f As Form)
                                                                                    ' OnForm may be called with the pay window itself,
                                                                                    ' which must stay open; every other window is
                                                                                    ' recorded and closed.
                                                                                    If f Is Pay Then Exit Sub
                                                                                    Opened.Add(f.Name)
                                                                                    f.Close()
                                                                                End Sub)
                Assert.Equal({"frmGridSet"}, Opened.ToArray())
                ' 人员定位 李四, then 查看人员资料 opens his card.
                Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "查看(&V)", "人员定位"),
                         Sub(f As Form)
                             If f.Name <> "frmBaseSelectSingle" Then Exit Sub
                             Dim S = CType(f, Easy.Win.FrameworkForm)
                             ' The picker takes its choice from the current cell, so a cell on
                             ' 李四's row is made current before OK.
                             S.Grid.CurrentCell = S.Grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells("FName").Value) = "李四").Cells("FName")
                             S.ClickButton("cmdOK")
                         End Sub)
                ' Grid.Row now points at 李四, and 查看人员资料 opens the card for that row.
                Assert.Equal("李四", Grid(Grid.Row, "FEmpName"))
                Dim Card As String = ""
                Db.Drive(Sub() PayMgrTests.MenuClick(Pay, "查看(&V)", "查看人员资料"), Sub(f As Form)
                                                                                      If f.Name <> "frmBasicItemEdit" Then Exit Sub
                                                                                      Card = Db.Find(Of TextBox)(f, "FName").Text
                                                                                      f.Close()
                                                                                  End Sub)
                Assert.Equal("李四", Card)
            Finally
                Pay.Close()
            End Try
            ' The order chosen in the query is read back on the next opening.
            Pay = PayMgrTests.Open(D, 2024, 5, 1)
            Try
                Assert.Equal("排序:工号(降序)", Status(Pay, "stbOrderBy"))
                ' 王五 comes first again because the descending 工号 order is restored on opening.
                Assert.Equal("王五", GridOf(Pay)(0, "FEmpName"))
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub

    ' A clerk with view and input rights on 职员工资 (and the visible right of one protected column), view only on
    ' 工人工资 and none on 临时工资.
    <Fact>
    Public Sub WithoutViewRightTheGridStaysEmptyAndWithoutInputRightItIsReadOnly()
        Using D As New Db
            PayMgrTests.Seed(D)
            For Each Sql As String In {
                "Insert Into t_User(FName,FPwd,FIsAdmin,FDisabled) Values('Clerk','',0,0)",
                "Insert Into t_UserRight(FUserID,FRightCode) Values(2,'Sys-PayProject-1.View')",
                "Insert Into t_UserRight(FUserID,FRightCode) Values(2,'Sys-PayProject-1.cmdInput')",
                "Insert Into t_UserRight(FUserID,FRightCode) Values(2,'Sys-PayProject-2.View')",
                "Update gz_column Set FProtect=1 Where FColumnName In ('gz_01','gz_02')",
                "Insert Into t_UserRight(FUserID,FRightCode) Values(2,'Sys-PayProject-1.0.gz_02.Operate2_Visible')",
                "Insert Into gz_Projects(FProjID,FProjName,FIndex) Values(2,'工人工资',2)",
                "Insert Into gz_Projects(FProjID,FProjName,FIndex) Values(3,'临时工资',3)",
                "Insert Into gz_projects_pay(FProjID,FYear,FMonth,FCheck) Values(2,2024,5,0)",
                "Insert Into gz_projects_pay(FProjID,FYear,FMonth,FCheck) Values(3,2024,5,0)",
                "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID) Values(2024,5,2,3,1)",
                "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID) Values(2024,5,3,3,1)"}
                D.Cnn.Execute(Sql)
            Next
            ' Clerk has view and input on scheme 1, view only on scheme 2 and nothing on scheme 3.
            ' The one visible right covers gz_02.
            PayMgrTests.SignIn("Clerk")
            ' The last argument is the signed-in user's FID, 2 for Clerk.
            Dim Pay As Form = PayMgrTests.Open(D, 2024, 5, 1, 2)
            Try
                Dim Grid = GridOf(Pay)
                Dim Tree As TreeView = Db.Find(Of TreeView)(Pay, "BasicNodeTreeView1")
                Assert.True(Grid.AllowEditing)
                ' Protected columns: 基本工资 hidden, 计件工资 shown but not editable.
                Assert.False(Grid.Cols("gz_01").Visible)
                Assert.True(Grid.Cols("gz_02").Visible)
                Assert.False(Grid.Cols("gz_02").AllowEditing)
                ' Tree.Nodes(2) is 临时工资, on which the clerk has no right.
                Dim Msgs = Db.Drive(Sub() Tree.SelectedNode = Tree.Nodes(2), Nothing)
                Assert.Contains(Msgs, Function(m) m.Contains("对不起，您没有临时工资数据的查看权限！"))
                Assert.Equal(0, Grid.Rows.Count)
                Assert.False(Grid.AllowEditing)
                Assert.False(PayMgrTests.MenuItem(Pay, "数据(&E)", "添加人员").Enabled)
                ' Nodes(1) is 工人工资 with view only: its one row (employee 3) is shown, cannot be
                ' edited, and the title says so.
                Db.Drive(Sub() Tree.SelectedNode = Tree.Nodes(1), Nothing)
                Assert.EndsWith("（没有录入权限，数据只读）", Pay.Text)
                Assert.Equal(1, Grid.Rows.Count)
                Assert.False(Grid.AllowEditing)
                Assert.False(PayMgrTests.MenuItem(Pay, "数据(&E)", "重新计算").Enabled)
            Finally
                Pay.Close()
            End Try
        End Using
    End Sub
End Class
