Imports Xunit

' Shared set-up of the 月度工资 tests: a month of a scheme, sign-in, and EasyRSGZ.PayMgr → frmPayMgr as frmMain's
' "MonthPayMgr" runs it.
Public Class PayMgrTests
    ''' <summary>
    ''' The seed gives two departments, three employees and scheme 1 with month 2024-5 open (FCheck
    ''' 0). Pay rows exist for employees 1 and 2 in May and for employee 3 in June only. gz_03's
    ''' expression mixes a bracketed description, [基本工资], with a bare column name, gz_02. The
    ''' piece-rate bills total 100.5 + 20 = 120.5 for employee 1 on a May bill, and 999 for employee
    ''' 2 on a June bill.
    ''' </summary>
    Friend Shared Sub Seed(ByVal D As Db)
        For Each Sql As String In {
            "Insert Into Base_Dept(FCode,FName,FFullName,FNodeKey) Values('01','生产部','公司/生产部','01')",
            "Insert Into Base_Dept(FCode,FName,FFullName,FNodeKey) Values('02','销售部','公司/销售部','02')",
            "Insert Into t_Employee(FCode,FName,FParentID) Values('E001','张三',1)",
            "Insert Into t_Employee(FCode,FName,FParentID) Values('E002','李四',2)",
            "Insert Into t_Employee(FCode,FName,FParentID) Values('E003','王五',1)",
            "Insert Into gz_Projects(FProjID,FProjName,FIndex) Values(1,'职员工资',1)",
            "Insert Into gz_projects_pay(FProjID,FYear,FMonth,FCheck) Values(1,2024,5,0)",
            "Insert Into gz_column(FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FIndex,FColumnExpression) Values(1,'gz_01','基本工资','',2,1,1,0,1,'')",
            "Insert Into gz_column(FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FIndex,FColumnExpression) Values(1,'gz_02','计件工资','',2,1,1,0,2,'')",
            "Insert Into gz_column(FProjID,FColumnName,FColumnDesc,FColumnCaption,FDataType,FVisible,FAllowEdit,FProtect,FIndex,FColumnExpression) Values(1,'gz_03','应发工资','',2,1,0,0,3,'[基本工资]+gz_02')",
            "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,gz_01) Values(2024,5,1,1,1,3000)",
            "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,gz_01) Values(2024,5,1,2,2,4000)",
            "Insert Into gz_pay(FYear,FMonth,FProjID,FEmpID,FDeptID,gz_01) Values(2024,6,1,3,1,5000)",
            "Insert Into t_r_syspara(FKey,FValue) Values('1-0-Column','gz_02')",
            "Insert Into Bill_EmpPieceDayReport_Base(FBillID,FDate,FCheck1) Values(1,'2024-05-10',1)",
            "Insert Into Bill_EmpPieceDayReport_Base(FBillID,FDate,FCheck1) Values(2,'2024-06-10',1)",
            "Insert Into Bill_EmpPieceDayReport_Detail(FBillID,FEmpID,FMoney) Values(1,1,100.5)",
            "Insert Into Bill_EmpPieceDayReport_Detail(FBillID,FEmpID,FMoney) Values(1,1,20)",
            "Insert Into Bill_EmpPieceDayReport_Detail(FBillID,FEmpID,FMoney) Values(2,2,999)"}
            ' Each statement runs on its own, in array order. The literal FParentID and FEmpID
            ' numbers must match the keys the earlier inserts receive, so reordering the list
            ' changes which employee belongs where.
            D.Cnn.Execute(Sql)
        Next
    End Sub

    Friend Shared Sub SignIn(Optional ByVal UserName As String = "Admin")
        Dim U As New Easy.Win.EasyUser.EasyUser With {.DBName = "EasyRsGz", .TryDays = 30}
        ' Today's date is stored under the try-start key before Login runs. Each run then starts
        ' from a value set here, not from one left by an earlier run.
        U.SaveLocalValue("EasyUser-TryStart-", Format(Today, "yyyy-MM-dd"))
        ' Login runs while the callback fills each form it is handed. Assert.True makes a refused
        ' sign-in fail the calling test at once.
        Db.Drive(Sub() Assert.True(U.Login()),
                 Sub(f As Form)
                     Db.Find(Of TextBox)(f, "txtServer").Text = "."
                     Db.Find(Of TextBox)(f, "txtUserName").Text = UserName
                     Db.Find(Of Button)(f, "btnOK").PerformClick()
                 End Sub)
    End Sub

    ' The menu entry Text of the top menu Menu of form f.
    Friend Shared Function MenuItem(ByVal f As Form, ByVal Menu As String, ByVal Text As String) As ToolStripItem
        ' The caption match is exact, accelerator marks such as "(&E)" included. First throws if
        ' either the top menu or its entry is missing, which fails the test.
        Dim Bar As MenuStrip = Db.Find(Of MenuStrip)(f, "C1MainMenu1")
        Dim Top As ToolStripMenuItem = Bar.Items.Cast(Of ToolStripItem)().OfType(Of ToolStripMenuItem)().First(Function(i) i.Text = Menu)
        ' The drop-down is opened for the lookup and closed again before the caller clicks, so no
        ' menu is left open when the item runs.
        Top.ShowDropDown()
        Dim Item As ToolStripItem = Top.DropDownItems.Cast(Of ToolStripItem)().First(Function(i) i.Text = Text)
        Top.HideDropDown()
        Return Item
    End Function

    ' Clicks the menu entry Text of the top menu Menu of form f.
    Friend Shared Sub MenuClick(ByVal f As Form, ByVal Menu As String, ByVal Text As String)
        MenuItem(f, Menu, Text).PerformClick()
    End Sub

    ' 月度工资 as frmMain's "MonthPayMgr" opens it (EasyRSGZ.PayMgr), for month Year/Month and scheme ProjID chosen in
    ' its month and scheme choice (PaySetupTests tests that window itself); the frmPayMgr shown, and the messages of its load.
    Friend Shared Function Open(ByVal D As Db, ByVal Year As Integer, ByVal Month As Integer, ByVal ProjID As Integer, Optional ByVal UserID As Integer = 1, Optional ByVal Messages As List(Of String) = Nothing) As Form
        ' A fresh EasyRSGZ shares the test's connection, so it sees the rows the test seeded.
        ' UserID defaults to 1.
        Dim RSGZ As New EasyRSGZ.EasyRSGZ
        RSGZ.Connection = D.Cnn
        RSGZ.UserID = UserID
        ' Drive runs PayMgr and passes each form that opens to the callback. It returns the
        ' messages raised during the run, which Open hands back through Messages.
        Dim m = Db.Drive(Sub() RSGZ.PayMgr(),
                         Sub(f As Form)
                             ' Forms other than the month and scheme choice pass through
                             ' untouched.
                             If f.Name <> "frmMonthPayProjSel" Then Exit Sub
                             ' The scheme, then the month (新建月份 picks the row of a month the scheme has).
                             Db.Find(Of ComboBox)(f, "cmbProj").SelectedValue = ProjID
                             Db.Find(Of NumericUpDown)(f, "nudYear").Value = Year
                             Db.Find(Of NumericUpDown)(f, "nudMonth").Value = Month
                             ' 新建月份 comes before OK, whether or not the month already exists.
                             Db.Find(Of Button)(f, "btnNewMonth").PerformClick()
                             Db.Find(Of Button)(f, "btnOK").PerformClick()
                         End Sub)
        ' Messages are collected only when the caller passes a list.
        If Messages IsNot Nothing Then Messages.AddRange(m)
        ' frmPayMgr is still open after Drive returns, so it is found among the open forms. First
        ' throws if it never opened, for example when the choice was refused.
        Return Application.OpenForms.Cast(Of Form)().First(Function(f) f.Name = "frmPayMgr")
    End Function
End Class
