' Exposes the payroll and attendance module to a host application as one class whose properties
' copy host settings (connections, user ID, title, event handler) into shared state in ModMain and
' ICDevice, and whose methods open the module's forms and reports. Every new instance first calls
' ModRSGZ.Active, so the host should create it and then assign its properties before calling any
' entry method. Many entry methods first check the user's RegisterAttachKey and a permission. They
' then either show a modal dialog and dispose it, or hand the form to the host's MdiParent as a
' tab page.
Imports Easy.Win.DB
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyReport
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyBill
Public Class EasyRSGZ
    ''' <summary>
    ''' Runs ModRSGZ.Active on each construction, so creating several instances repeats that call.
    ''' </summary>
    Public Sub New()
        ModRSGZ.Active()
    End Sub
    Public Property ApplicationTitle() As String
        Get
            Return ModMain.ApplicationTitle
        End Get
        Set(ByVal Value As String)
            ModMain.ApplicationTitle = Value
        End Set
    End Property
    Public Property Employee_ItemClassID() As String
        Get
            Return ModMain.Employee_ItemClassID
        End Get
        Set(ByVal Value As String)
            ' Writes the value to both ModMain and ICDevice so the two copies stay equal; the
            ' getter reads only ModMain's copy.
            ModMain.Employee_ItemClassID = Value
            ModMain.ICDevice.Employee_ItemClassID = Value
        End Set
    End Property

    Public Sub ProjectMgr()
        ' If t_CustomFunctions has an enabled row for this code, the extended permission decides
        ' access; with no such row, only an administrator may continue.
        If CnnMain.GetSingleValue("select count(*) from t_CustomFunctions where FCode='工资方案管理' and FIsFunction=1") > 0 Then
            If Not ModMain.EasyUser.CheckEnabledExtend("工资方案管理", True, 0) Then
                Exit Sub
            End If
        Else
            If Not ModMain.EasyUser.CheckIsAdministrator(0, True) Then Exit Sub
        End If
        ' An empty RegisterAttachKey or exactly "人事工资" admits the user; any other key shows the
        ' not-purchased message instead.
        If ModMain.EasyUser.RegisterAttachKey = "" Or ModMain.EasyUser.RegisterAttachKey = "人事工资" Then
            Dim frm As frmGzColumn
            frm = New frmGzColumn
            ' When MdiParent is Nothing, a Form or a Panel, the form runs modally and is disposed
            ' on close. Any other host type gets the form added to its TabPages through late
            ' binding, and the form is not disposed here.
            If ModMain.EasyBill.MdiParent Is Nothing OrElse TypeOf ModMain.EasyBill.MdiParent Is Form OrElse TypeOf ModMain.EasyBill.MdiParent Is Panel Then
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            Else
                ModMain.EasyBill.MdiParent.TabPages.Add(frm)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End If
    End Sub
    Public Sub ProjDistribute()
        ' Same gate and display rules as ProjectMgr, keyed on the distribution function code.
        If CnnMain.GetSingleValue("select count(*) from t_CustomFunctions where FCode='工资方案分配' and FIsFunction=1") > 0 Then
            If Not ModMain.EasyUser.CheckEnabledExtend("工资方案分配", True, 0) Then
                Exit Sub
            End If
        Else
            If Not ModMain.EasyUser.CheckIsAdministrator(0, True) Then Exit Sub
        End If
        If ModMain.EasyUser.RegisterAttachKey = "" Or ModMain.EasyUser.RegisterAttachKey = "人事工资" Then
            Dim frm As frmDistributeProj
            frm = New frmDistributeProj
            If ModMain.EasyBill.MdiParent Is Nothing OrElse TypeOf ModMain.EasyBill.MdiParent Is Form OrElse TypeOf ModMain.EasyBill.MdiParent Is Panel Then
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            Else
                ModMain.EasyBill.MdiParent.TabPages.Add(frm)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End If
    End Sub
    Public Sub StandardPayMgr()
        If ModMain.EasyUser.RegisterAttachKey = "" Or ModMain.EasyUser.RegisterAttachKey = "人事工资" Then
            ' At least one row must exist in gz_Projects. The form opens modelessly with Show, so
            ' it is not disposed here.
            If CnnMain.GetSingleValue("Select count(*) from gz_Projects") > 0 Then
                Dim frm As frmStandardPayInput
                frm = New frmStandardPayInput()
                If ModMain.EasyBill.MdiParent Is Nothing OrElse TypeOf ModMain.EasyBill.MdiParent Is Form OrElse TypeOf ModMain.EasyBill.MdiParent Is Panel Then
                    frm.Show()
                Else
                    ModMain.EasyBill.MdiParent.TabPages.Add(frm)
                End If

            Else
                MsgBox("没有定义工资方案！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End If
    End Sub

    Public Sub PayMgr()
        If ModMain.EasyUser.RegisterAttachKey = "" Or ModMain.EasyUser.RegisterAttachKey = "人事工资" Then
            Dim frmProj As frmMonthPayProjSel
            frmProj = New frmMonthPayProjSel()
            ' Only an OK result opens the pay form. Year and month come from the selection grid's
            ' current row through Val, so a cell holding "12" gives 12 and a blank cell gives 0.
            ' The project ID is the combo box's SelectedValue.
            If frmProj.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                Dim frm As frmPayMgr
                frm = New frmPayMgr
                frm.Year = Val(frmProj.EasyGrid1.Item(frmProj.EasyGrid1.Row, "FYear"))
                frm.Month = Val(frmProj.EasyGrid1.Item(frmProj.EasyGrid1.Row, "FMonth"))
                frm.EditProjID = frmProj.cmbProj.SelectedValue
                If ModMain.EasyBill.MdiParent Is Nothing OrElse TypeOf ModMain.EasyBill.MdiParent Is Form OrElse TypeOf ModMain.EasyBill.MdiParent Is Panel Then
                    frm.Show()
                Else
                    ModMain.EasyBill.MdiParent.TabPages.Add(frm)
                End If
            End If
            ' The selection dialog is disposed on both the OK and the cancel path, after its
            ' values have been read.
            frmProj.Dispose()
            frmProj = Nothing
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End If
    End Sub

    ''' <summary>
    ''' Opens with no licence or permission check, unlike the payroll entries above.
    ''' </summary>
    Public Sub ParaSet()
        Dim frm As frmincomTaxParaSet
        frm = New frmincomTaxParaSet
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing

    End Sub
    Public Sub PeriodDaySet()
        Dim frm As frmPeriodDaySet
        frm = New frmPeriodDaySet
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing

    End Sub

    ''' <summary>
    ''' Sets both the main and the account connection plus ICDevice's connection. Assigning this
    ''' after ConnectionAccount overwrites the separate account connection, so split connections
    ''' must be assigned after this one.
    ''' </summary>
    Public WriteOnly Property Connection() As Easy.Win.EasyDBConnection
        Set(ByVal Value As Easy.Win.EasyDBConnection)
            CnnMain = Value
            CnnAccount = Value
            ICDevice.Connection = Value
        End Set
    End Property
    ''' <summary>
    ''' Leaves CnnAccount unchanged and keeps ICDevice on the main connection.
    ''' </summary>
    Public WriteOnly Property ConnectionMain() As Easy.Win.EasyDBConnection
        Set(ByVal Value As Easy.Win.EasyDBConnection)
            CnnMain = Value
            ICDevice.Connection = Value
        End Set
    End Property
    Public WriteOnly Property ConnectionAccount() As Easy.Win.EasyDBConnection
        Set(ByVal Value As Easy.Win.EasyDBConnection)
            CnnAccount = Value
        End Set
    End Property
    ''' <summary>
    ''' Copies the ID to ModMain and ICDevice; there is no getter.
    ''' </summary>
    Public WriteOnly Property UserID() As Integer
        Set(ByVal Value As Integer)
            ModMain.UserID = Value
            ICDevice.UserID = Value
        End Set
    End Property
    Public Property EventHandler() As System.EventHandler
        Get
            Return ModMain.IEventHandler
        End Get
        Set(ByVal Value As System.EventHandler)
            ModMain.IEventHandler = Value
        End Set
    End Property
    ''' <summary>
    ''' Form must be a frmPayMgr. Any exception in these steps, including a failed cast, is caught
    ''' and shown as the message. The command is named from DataType, so DataType 4 gives
    ''' "cmdReadData4". If the failure happens after Commands.Add, the command stays registered.
    ''' </summary>
    Public Sub AddReadDataType(ByVal Form As Object, ByVal DataType As Integer, ByVal MenuText As String)
        Try
            Dim cm As C1.Win.C1Command.C1Command
            cm = New C1.Win.C1Command.C1Command
            cm.Name = "cmdReadData" & DataType
            cm.Category = "User:"
            CType(Form, frmPayMgr).C1CommandHolder1.Commands.Add(cm)
            Dim cl As C1.Win.C1Command.C1CommandLink
            cl = New C1.Win.C1Command.C1CommandLink(cm)
            cl.Text = MenuText
            ' Inserts the link before the last two links of the edit menu. With fewer than two
            ' links the index is negative, and the exception is caught below.
            CType(Form, frmPayMgr).cmdEditMenu.CommandLinks.Insert(CType(Form, frmPayMgr).cmdEditMenu.CommandLinks.Count - 2, cl)
        Catch err As Exception
            MsgBox("添加数据读入类型失败，可能该类型已经存在，0－3为系统预设类型，用户类型必须从4开始！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End Try


    End Sub
    Public Sub DisableReadDataType(ByVal Form As Object, ByVal DataType As Integer)
        Try
            ' Finds the command by the same name pattern AddReadDataType uses; a name that is
            ' missing or a Form that is not a frmPayMgr ends in the message box.
            CType(Form, frmPayMgr).C1CommandHolder1.Commands("cmdReadData" & DataType).Visible = False
        Catch err As Exception
            MsgBox("禁用失败，无效的类型！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End Try

    End Sub
    Public Sub WorkSchemeMgr(Optional ByVal Modal As FormShowConstants = FormShowConstants.Show)
        ' Attendance entries accept only an empty RegisterAttachKey, so the "人事工资" key that opens
        ' payroll forms is refused here. Modal is passed straight to ShowReport and defaults to
        ' Show.
        If ModMain.EasyUser.RegisterAttachKey = "" Then
            If ModMain.EasyUser.CheckEnabledExtend("EmpCheck01", True, 0) Then
                ModMain.EasyReport.ShowReport("chk_Emp_WorkScheme_Data", Modal)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End If
    End Sub
    Public Sub WorkCardDataMgr(Optional ByVal Modal As FormShowConstants = FormShowConstants.Show)
        If ModMain.EasyUser.RegisterAttachKey = "" Then
            If ModMain.EasyUser.CheckEnabledExtend("EmpCheck03", True, 0) Then
                ModMain.EasyReport.ShowReport("chk_Emp_WorkCard_Data", Modal)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End If
    End Sub
    Public Sub WorkCalculateMgr(Optional ByVal Modal As FormShowConstants = FormShowConstants.Show)
        If ModMain.EasyUser.RegisterAttachKey = "" Then
            If ModMain.EasyUser.CheckEnabledExtend("EmpCheck06", True, 0) Then
                ModMain.EasyReport.ShowReport("chk_Emp_Work_Detail", Modal)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End If
    End Sub
    Public Sub WorkCountMgr(Optional ByVal Modal As FormShowConstants = FormShowConstants.Show)
        If ModMain.EasyUser.RegisterAttachKey = "" Then
            If ModMain.EasyUser.CheckEnabledExtend("EmpCheck09", True, 0) Then
                ModMain.EasyReport.ShowReport("chk_Emp_Work_Total", Modal)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ModMain.ApplicationTitle)
        End If
    End Sub

    Public Sub WorkSignIn()
        ' Requires the logged-in user to be linked to an employee ID greater than zero.
        If ModMain.EasyUser.GetLoginEmployeeID() > 0 Then
            Dim frm As frmSignIn
            frm = New frmSignIn
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Else
            MsgBox("当前操作用户没有关联员工档案，不能进行本操作！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub
    Public Sub WorkSignOut()
        ' Same employee-link rule as WorkSignIn.
        If ModMain.EasyUser.GetLoginEmployeeID() > 0 Then
            Dim frm As frmSignOut
            frm = New frmSignOut
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Else
            MsgBox("当前操作用户没有关联员工档案，不能进行本操作！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub
    Public Sub WorkDataClearUp()
        ' Gated only by the EmpCheck14 permission, with no RegisterAttachKey check.
        If ModMain.EasyUser.CheckEnabledExtend("EmpCheck14", True, 0) Then
            Dim frm As frmWorkDataClearUp
            frm = New frmWorkDataClearUp
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        End If
    End Sub
    Public Property DisableRSGZScript() As Boolean
        Get
            Return ModMain.DisableRSGZScript
        End Get
        Set(ByVal Value As Boolean)
            ModMain.DisableRSGZScript = Value
            ' Setting True clears ModRSGZ's BasicEvent and BillEvent handlers. Setting False
            ' afterwards only changes the flag and does not restore them.
            If Value Then
                ModRSGZ.BasicEvent = Nothing
                ModRSGZ.BillEvent = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Opens the card-time reader modally with no licence, permission or employee-link check.
    ''' </summary>
    Public Sub ComputerReadCardTime()
        Dim frm As New frmWorkCardTimeRead
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
    End Sub

End Class
