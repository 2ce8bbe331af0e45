' Acts as the host-facing entry point for the payroll and attendance module, copying connections,
' user ID and settings into shared module state (ModMain, ModRSGZ, ICDevice) and opening the
' module's forms and reports. Those setters write the values the forms later read, so the host
' should assign them before calling any form-opening method. Each opener checks permissions and
' the registration key stored on EasyUser, then shows its form. If EasyBill.MdiParent is absent, a
' Form or a Panel, the form runs as a dialog or standalone window; otherwise it is added to the
' host's TabPages.
Imports System.Data.OleDb

Public Class EasyRSGZ
    Public Property ApplicationTitle() As String
        Get
            Return ModMain.ApplicationTitle
        End Get
        Set(ByVal Value As String)
            ModMain.ApplicationTitle = Value
        End Set
    End Property

    ''' <summary>
    ''' The setter pushes the value to both ModMain and ICDevice so they stay in step, while the
    ''' getter reads only ModMain.
    ''' </summary>
    Public Property Employee_ItemClassID() As String
        Get
            Return ModMain.Employee_ItemClassID
        End Get
        Set(ByVal Value As String)
            ModMain.Employee_ItemClassID = Value
            ICDevice.Employee_ItemClassID = Value
        End Set
    End Property

    Public Sub ProjectMgr()
        ' A t_CustomFunctions row with this FCode and FIsFunction=1 switches the check to the
        ' extended permission for that code; without such a row only an administrator may
        ' continue.
        If CnnMain.GetSingleValue("select count(*) from t_CustomFunctions where FCode='工资方案管理' and FIsFunction=1") > 0 Then
            If EasyUser.CheckEnabledExtend("工资方案管理", True, 0) = False Then Exit Sub
        Else
            If EasyUser.CheckIsAdministrator(0, True) = False Then Exit Sub
        End If

        ' Only an empty registration key or this exact key passes. Because this is `Or`, both
        ' comparisons are always evaluated.
        If EasyUser.RegisterAttachKey = "" Or EasyUser.RegisterAttachKey = "人事工资" Then

            Dim frm As New frmGzColumn()

            ' Dialogs are disposed as soon as ShowDialog returns. In the tab-host branch the form
            ' stays alive inside the tab and is not disposed here.
            If EasyBill.MdiParent Is Nothing OrElse TypeOf EasyBill.MdiParent Is Form OrElse TypeOf EasyBill.MdiParent Is Panel Then
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            Else
                EasyBill.MdiParent.TabPages.Add(frm)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    Public Sub ProjDistribute()
        If CnnMain.GetSingleValue("select count(*) from t_CustomFunctions where FCode='工资方案分配' and FIsFunction=1") > 0 Then
            If EasyUser.CheckEnabledExtend("工资方案分配", True, 0) = False Then Exit Sub
        Else
            If EasyUser.CheckIsAdministrator(0, True) = False Then Exit Sub
        End If

        If EasyUser.RegisterAttachKey = "" Or EasyUser.RegisterAttachKey = "人事工资" Then
            Dim frm As New frmDistributeProj()

            If EasyBill.MdiParent Is Nothing OrElse TypeOf EasyBill.MdiParent Is Form OrElse TypeOf EasyBill.MdiParent Is Panel Then
                frm.ShowDialog()
                frm.Dispose()
                frm = Nothing
            Else
                EasyBill.MdiParent.TabPages.Add(frm)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    Public Sub StandardPayMgr()
        If EasyUser.RegisterAttachKey = "" Or EasyUser.RegisterAttachKey = "人事工资" Then
            ' At least one row must exist in gz_Projects before standard pay input opens. This
            ' form is shown modeless, so it is not disposed here.
            If CnnMain.GetSingleValue("Select count(*) from gz_Projects") > 0 Then
                Dim frm As New frmStandardPayInput()

                If EasyBill.MdiParent Is Nothing OrElse TypeOf EasyBill.MdiParent Is Form OrElse TypeOf EasyBill.MdiParent Is Panel Then
                    frm.Show()
                Else
                    EasyBill.MdiParent.TabPages.Add(frm)
                End If
            Else
                MsgBox("没有定义工资方案！", MsgBoxStyle.Exclamation, ApplicationTitle)
            End If
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    Public Sub PayMgr()
        If EasyUser.RegisterAttachKey = "" Or EasyUser.RegisterAttachKey = "人事工资" Then
            Dim frmSel As New frmMonthPayProjSel()
            ' Year and month are read from the grid's current row with Val, so a blank or
            ' non-numeric cell becomes 0. The project ID is narrowed to Short by CShort.
            If frmSel.ShowDialog() = Windows.Forms.DialogResult.OK Then
                Dim frm As New frmPayMgr()
                frm.Year = Val(frmSel.EasyGrid1.Item(frmSel.EasyGrid1.Row, "FYear"))
                frm.Month = Val(frmSel.EasyGrid1.Item(frmSel.EasyGrid1.Row, "FMonth"))
                frm.EditProjID = CShort(frmSel.cmbProj.SelectedValue)

                If EasyBill.MdiParent Is Nothing OrElse TypeOf EasyBill.MdiParent Is Form OrElse TypeOf EasyBill.MdiParent Is Panel Then
                    frm.Show()
                Else
                    EasyBill.MdiParent.TabPages.Add(frm)
                End If
            End If
            ' The selector is disposed on both OK and cancel. This happens only after its values
            ' have been copied into frmPayMgr.
            frmSel.Dispose()
            frmSel = Nothing
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    ''' <summary>
    ''' Unlike the payroll openers, no permission or registration check is made before showing this
    ''' dialog.
    ''' </summary>
    Public Sub ParaSet()
        Dim frm = New frmincomTaxParaSet
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
    End Sub

    Public Sub PeriodDaySet()
        Dim frm = New frmPeriodDaySet
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
    End Sub

    ''' <summary>
    ''' Sets the main and account connections to the same object and also hands it to ICDevice. A
    ''' later ConnectionMain or ConnectionAccount assignment overrides one side only.
    ''' </summary>
    Public WriteOnly Property Connection() As Easy.Win.EasyDBConnection
        Set(ByVal Value As Easy.Win.EasyDBConnection)
            CnnMain = Value
            CnnAccount = Value

            ICDevice.Connection = Value
        End Set
    End Property

    ''' <summary>
    ''' Replaces only the main connection and ICDevice's connection; the account connection keeps
    ''' its previous value.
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

    Public WriteOnly Property UserID() As Integer
        Set(ByVal Value As Integer)
            ModMain.UserID = Value

            ICDevice.UserID = Value
        End Set
    End Property

    Public Property EventHandler() As EventHandler
        Get
            Return IEventHandler
        End Get
        Set(ByVal Value As EventHandler)
            IEventHandler = Value
        End Set
    End Property

    ''' <summary>
    ''' Form must be a frmPayMgr, otherwise the cast throws and the catch shows its message. The new
    ''' command is named "cmdReadData" plus DataType. Its link is inserted at Count - 2, so with 5
    ''' existing links it lands at index 3, ahead of the last two entries.
    ''' </summary>
    Public Sub AddReadDataType(ByVal Form As Object, ByVal DataType As Integer, ByVal MenuText As String)
        Try
            Dim mnuItem As New C1.Win.C1Command.C1Command
            mnuItem.Name = "cmdReadData" & DataType
            mnuItem.Category = "User:"
            CType(Form, frmPayMgr).C1CommandHolder1.Commands.Add(mnuItem)

            Dim cmdLink As New C1.Win.C1Command.C1CommandLink(mnuItem)
            cmdLink.Text = MenuText
            CType(Form, frmPayMgr).cmdEditMenu.CommandLinks.Insert(CType(Form, frmPayMgr).cmdEditMenu.CommandLinks.Count - 2, cmdLink)
        Catch ex As Exception
            ' Any failure in the block, including a failed cast or add, shows this single message.
            ' The message says types 0 to 3 are preset and user types start at 4.
            MsgBox("添加数据读入类型失败，可能该类型已经存在，0－3为系统预设类型，用户类型必须从4开始！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Looks the command up by the same "cmdReadData" &amp; DataType name used in AddReadDataType
    ''' and hides it rather than removing it. An unknown type or the wrong form type lands in the
    ''' catch.
    ''' </summary>
    Public Sub DisableReadDataType(ByVal Form As Object, ByVal DataType As Integer)
        Try
            CType(Form, frmPayMgr).C1CommandHolder1.Commands("cmdReadData" & DataType).Visible = False
        Catch ex As Exception
            MsgBox("禁用失败，无效的类型！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End Try
    End Sub
    ''' <summary>
    ''' The attendance report openers accept only an empty registration key, stricter than the
    ''' payroll openers. Each one checks its own EmpCheck permission code before calling
    ''' EasyReport.ShowReport with a fixed report name. Modal defaults to NonModal.
    ''' </summary>
    Public Sub WorkSchemeMgr(Optional ByVal Modal As Easy.Win.EasyReport.FormShowConstants = Easy.Win.EasyReport.FormShowConstants.NonModal)
        If EasyUser.RegisterAttachKey = "" Then
            If EasyUser.CheckEnabledExtend("EmpCheck01", True, 0) Then EasyReport.ShowReport("chk_Emp_WorkScheme_Data", Modal)
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    Public Sub WorkCardDataMgr(Optional ByVal Modal As Easy.Win.EasyReport.FormShowConstants = Easy.Win.EasyReport.FormShowConstants.NonModal)
        If EasyUser.RegisterAttachKey = "" Then
            If EasyUser.CheckEnabledExtend("EmpCheck03", True, 0) Then EasyReport.ShowReport("chk_Emp_WorkCard_Data", Modal)
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    Public Sub WorkCalculateMgr(Optional ByVal Modal As Easy.Win.EasyReport.FormShowConstants = Easy.Win.EasyReport.FormShowConstants.NonModal)
        If EasyUser.RegisterAttachKey = "" Then
            If EasyUser.CheckEnabledExtend("EmpCheck06", True, 0) Then EasyReport.ShowReport("chk_Emp_Work_Detail", Modal)
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    Public Sub WorkCountMgr(Optional ByVal Modal As Easy.Win.EasyReport.FormShowConstants = Easy.Win.EasyReport.FormShowConstants.NonModal)
        If EasyUser.RegisterAttachKey = "" Then
            If EasyUser.CheckEnabledExtend("EmpCheck09", True, 0) Then EasyReport.ShowReport("chk_Emp_Work_Total", Modal)
        Else
            MsgBox("对不起，您没有购买此模块！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    Public Sub WorkSignIn()
        ' Sign-in is allowed only when the logged-in user is linked to an employee record, meaning
        ' GetLoginEmployeeID returns a value above 0.
        If EasyUser.GetLoginEmployeeID() > 0 Then
            Dim frm As New frmSignIn
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Else
            MsgBox("当前操作用户没有关联员工档案，不能进行本操作！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    Public Sub WorkSignOut()
        If EasyUser.GetLoginEmployeeID() > 0 Then
            Dim frm As New frmSignOut
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        Else
            MsgBox("当前操作用户没有关联员工档案，不能进行本操作！", MsgBoxStyle.Exclamation, ApplicationTitle)
        End If
    End Sub

    Public Sub WorkDataClearUp()
        ' Only the EmpCheck14 permission is checked here; the registration key is not consulted.
        If EasyUser.CheckEnabledExtend("EmpCheck14", True, 0) Then
            Dim frm As New frmWorkDataClearUp
            frm.ShowDialog()
            frm.Dispose()
            frm = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Setting True also clears ModRSGZ.BasicEvent and BillEvent. Setting False only updates the
    ''' flag and does not restore those handlers.
    ''' </summary>
    Public Property DisableRSGZScript() As Boolean
        Get
            Return ModMain.DisableRSGZScript
        End Get
        Set(ByVal Value As Boolean)
            ModMain.DisableRSGZScript = Value
            If Value Then
                ModRSGZ.BasicEvent = Nothing
                ModRSGZ.BillEvent = Nothing
            End If
        End Set
    End Property

    ''' <summary>
    ''' Opens the card-time reading dialog with no permission or registration check.
    ''' </summary>
    Public Sub ComputerReadCardTime()
        Dim frm = New frmWorkCardTimeRead()
        frm.ShowDialog()
        frm.Dispose()
        frm = Nothing
    End Sub

    ''' <summary>
    ''' Active runs at construction, before the host has had a chance to assign any connection or
    ''' user property.
    ''' </summary>
    Public Sub New()
        Active()
    End Sub
End Class
