' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.EasyReport -- report definitions
' (t_r_main: FReportID, FReportName, FSourceString, FParentID -> t_menu_tvw_group FClass='Report'; report
' commands t_r_command), the report list and report window, their events, and the reminder/message panels.
Namespace Easy.Win.EasyReport

    Public Enum FormShowConstants
        Show = 0
        Modal = 1
        NonModal = 2
    End Enum

    Public Enum RetrieveAfterOpenEnum
        NoRetrieve = 0
        Retrieve = 1
        RetrieveByEasyWhere = 2
    End Enum

    Public Class EasyReport
        Public Connection As Easy.Win.EasyDBConnection
        Public UserID As Integer
        Public StatusBarStatePanel As Object
        Public StatusBarHelpPanel As Object
        ' One event hub for the copy: a report opened through any EasyReport (EasyRSGZ's too) reaches the program's handlers.
        Private Shared m_Event As New EventHandler
        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return m_Event
            End Get
        End Property

        ' The reports of class ClassCode (the code of their report group starts with it; "" = all). 打开 opens one.
        Public Sub ShowReportList(Optional ByVal ClassCode As String = "", Optional ByVal a As Object = Nothing, Optional ByVal Owner As Form = Nothing)
            Dim f As New FrameworkForm("帐簿报表")
            f.Name = "frmReportList"
            f.ShowTable(Connection.GetDataTable("Select r.FReportID,r.FReportName,g.FCode from t_r_main r inner join t_menu_tvw_group g on r.FParentID=g.FID Where g.FClass='Report' And g.FCode like @p1 order by g.FCode,r.FIndex", ClassCode & "%"))
            Dim Open As Action = Sub()
                                     If f.Grid.CurrentRow IsNot Nothing Then ShowReport(CStr(f.Grid.CurrentRow.Cells("FReportID").Value), FormShowConstants.Modal, f)
                                 End Sub
            f.AddButton("cmdOpen", "打开", Sub() Open())
            AddHandler f.Grid.CellDoubleClick, Sub() Open()
            f.ShowDialog(Owner)
            f.Dispose()
        End Sub

        ' Opens report ReportID. Shapes: (id, show, retrieve, where, whereText, where2, whereText2, params) and
        ' (id, show, owner, retrieve, , , , , params).
        Public Sub ShowReport(ByVal ReportID As String, Optional ByVal Show As FormShowConstants = FormShowConstants.Modal, Optional ByVal a3 As Object = Nothing, Optional ByVal a4 As Object = Nothing, Optional ByVal a5 As Object = Nothing, Optional ByVal a6 As Object = Nothing, Optional ByVal a7 As Object = Nothing, Optional ByVal a8 As Object = Nothing, Optional ByVal a9 As Object = Nothing)
            Dim Owner As Form = Nothing, Wheres As New List(Of String), Params As Easy.Win.EasyWhere.ParameterCollection
            If TypeOf a3 Is Form Then
                Owner = CType(a3, Form)
                Params = TryCast(a9, Easy.Win.EasyWhere.ParameterCollection)
            Else
                If TypeOf a4 Is String AndAlso CStr(a4) <> "" Then Wheres.Add(CStr(a4))
                If TypeOf a6 Is String AndAlso CStr(a6) <> "" Then Wheres.Add(CStr(a6))
                Params = TryCast(a8, Easy.Win.EasyWhere.ParameterCollection)
            End If
            Dim r As DataRow = Connection.GetSingleRow("Select FReportName,FSourceString from t_r_main Where FReportID=@p1", ReportID)
            If r Is Nothing Then
                MsgBox("报表" & ReportID & "不存在！", MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            Dim f As New ReportForm(Me, ReportID, CStr(r("FReportName")), CStr(Easy.Win.EasyFC.IsNull(r("FSourceString"), "")), Wheres, Params)
            If Show = FormShowConstants.NonModal Then
                f.Show(Owner)
            Else
                f.ShowDialog(Owner)
                f.Dispose()
            End If
        End Sub

        Friend ReadOnly Property Events As EventHandler
            Get
                Return m_Event
            End Get
        End Property
    End Class

    ' The grid of the report window; e.Grid(row, "Field") reads a cell (row Nothing = the current row).
    Public Class ReportGrid
        Inherits DataGridView
        Default Public Shadows ReadOnly Property Item(ByVal Row As Object, ByVal ColName As String) As Object
            Get
                Dim i As Integer = If(Row Is Nothing, If(CurrentRow Is Nothing, -1, CurrentRow.Index), CInt(Row))
                If i < 0 OrElse i >= Rows.Count Then Return Nothing
                Return Rows(i).Cells(ColName).Value
            End Get
        End Property
    End Class

    ' The report window: the report's rows; its commands (t_r_command) and 刷新/帮助/关于 raise the report events.
    Public Class ReportForm
        Inherits FrameworkForm
        Public ReadOnly ReportID As String
        Private m_Report As EasyReport
        Private m_Source As String
        Private m_Wheres As List(Of String)
        Private m_Params As Easy.Win.EasyWhere.ParameterCollection

        Friend Sub New(ByVal Report As EasyReport, ByVal ReportID As String, ByVal Title As String, ByVal Source As String, ByVal Wheres As List(Of String), ByVal Params As Easy.Win.EasyWhere.ParameterCollection)
            MyBase.New(Title)
            Me.Name = "frmReport"
            Me.Controls.Remove(Grid)
            Grid = New ReportGrid
            Grid.Dock = DockStyle.Fill
            Grid.ReadOnly = True
            Grid.AllowUserToAddRows = False
            Grid.Name = "Grid"
            Me.Controls.Add(Grid)
            Grid.BringToFront()
            m_Report = Report
            Me.ReportID = ReportID
            m_Source = Source
            m_Wheres = Wheres
            m_Params = Params
            AddButton("cmdRefresh", "刷新", Sub() RefreshData())
            For Each c As DataRow In Report.Connection.GetDataTable("Select FCommandName,FText from t_r_command Where FReportID=@p1 order by FIndex", ReportID).Rows
                Dim Name As String = CStr(c("FCommandName"))
                AddButton(Name, CStr(c("FText")), Sub() Command(Name))
            Next
            AddButton("cmdHelp", "帮助", Sub()
                                             Dim e As New EventHandler.CommandClickEventArgs(ReportID, "cmdHelp")
                                             Report.Events.RaiseOnHelpClick(Report, e)
                                         End Sub)
            AddButton("cmdAbout", "关于", Sub()
                                              Dim e As New EventHandler.CommandClickEventArgs(ReportID, "cmdAbout")
                                              Report.Events.RaiseOnAboutClick(Report, e)
                                          End Sub)
            AddHandler Grid.CellDoubleClick, Sub()
                                                 Dim e As New EventHandler.GridDoubleClickEventArgs(ReportID, CType(Grid, ReportGrid))
                                                 Report.Events.RaiseGridDoubleClick(Report, e)
                                             End Sub
            RefreshData()
        End Sub

        ' Raises CommandClick for a report command; unless the handler undoes it, the default action runs (here, with
        ' no command definitions, it only says so on the status line).
        Public Sub Command(ByVal CommandName As String)
            Dim e As New EventHandler.CommandClickEventArgs(ReportID, CommandName)
            m_Report.Events.RaiseCommandClick(m_Report, e)
            If Not e.UnDoDefault Then Status.Text = "已执行：" & CommandName
        End Sub

        Public Sub RefreshData()
            Dim Sql As String = m_Source
            If m_Params IsNot Nothing Then
                For Each p As Easy.Win.EasyWhere.Parameter In m_Params
                    Sql = Sql.Replace(p.Name, Q(p.Value))
                Next
            End If
            For Each w As String In m_Wheres
                Sql &= " And " & w
            Next
            Try
                ShowTable(m_Report.Connection.GetDataTable(Sql))
                Status.Text = "共" & Table.Rows.Count & "行"
            Catch ex As Exception
                Status.Text = "报表数据读取失败：" & ex.Message
            End Try
        End Sub
    End Class

    ' The reminders panel of the navigation page (its list is filled by the reports it is given).
    Public Class AlarmItem
        Inherits UserControl
        Public ShowLastRefreshTime As Boolean
        Private lblTitle As New Label With {.Text = "提醒事项", .Dock = DockStyle.Top}
        Public ReadOnly List As New ListBox With {.Dock = DockStyle.Fill}
        Public Sub New()
            Controls.Add(List)
            Controls.Add(lblTitle)
        End Sub
    End Class

    ' The message inbox panel.
    Public Class MessageReceiver
        Inherits UserControl
        Private lblTitle As New Label With {.Text = "收到的消息", .Dock = DockStyle.Top}
        Public ReadOnly List As New ListBox With {.Dock = DockStyle.Fill}
        Public Sub New()
            Controls.Add(List)
            Controls.Add(lblTitle)
        End Sub
    End Class

    ' The message outbox panel.
    Public Class MessageSender
        Inherits UserControl
        Private lblTitle As New Label With {.Text = "发送消息", .Dock = DockStyle.Top}
        Public ReadOnly Text1 As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True}
        Public Sub New()
            Controls.Add(Text1)
            Controls.Add(lblTitle)
        End Sub
    End Class

    Public Class EventHandler
        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public ReadOnly ReportID As String
            Public ReadOnly CommandName As String
            Public UnDoDefault As Boolean
            Public Sub New(ByVal ReportID As String, ByVal CommandName As String)
                Me.ReportID = ReportID
                Me.CommandName = CommandName
            End Sub
        End Class
        Public Class GridDoubleClickEventArgs
            Inherits System.EventArgs
            Public ReadOnly ReportID As String
            Public ReadOnly Grid As ReportGrid
            Public UnDoDefault As Boolean
            Public Sub New(ByVal ReportID As String, ByVal Grid As ReportGrid)
                Me.ReportID = ReportID
                Me.Grid = Grid
            End Sub
        End Class

        Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event GridDoubleClick(ByVal sender As Object, ByVal e As GridDoubleClickEventArgs)

        Friend Sub RaiseCommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent CommandClick(sender, e)
        End Sub
        Friend Sub RaiseOnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnHelpClick(sender, e)
        End Sub
        Friend Sub RaiseOnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnAboutClick(sender, e)
        End Sub
        Friend Sub RaiseGridDoubleClick(ByVal sender As Object, ByVal e As GridDoubleClickEventArgs)
            RaiseEvent GridDoubleClick(sender, e)
        End Sub
    End Class
End Namespace
