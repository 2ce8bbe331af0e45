' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.EasyBill -- bills (templates are rows of
' t_m_form: FFormID, FName, FUpdateTableName; a bill is the row FBillID of that table), the bill window
' (DataWindow), the bill batch-processing centre, and the bill events (save, check, uncheck, command, help, about).
Namespace Easy.Win.EasyBill

    ' The bill window's show modes, in a module so that files importing both Easy.Win.EasyBill and
    ' Easy.Win.EasyReport get the report's FormShowConstants.
    Public Module BasicModule1
        Public Enum FormShowConstants
            Edit = 0
            Modal = 1
            NonModal = 2
        End Enum
    End Module

    Public Enum OperateModeEnum
        新增 = 0
        修改 = 1
        查看 = 2
    End Enum

    Public Class EasyBill
        Public Connection As Easy.Win.EasyDBConnection
        Public UserID As Integer
        Public StatusBarStatePanel As Object
        Public StatusBarHelpPanel As Object
        ' Where bill and module windows open: Nothing/Form/Panel = as dialogs, otherwise a host with TabPages.
        Public MdiParent As Object
        ' One event hub for the process: every EasyBill object (of the program and of its add-ins) hears every bill.
        Private Shared m_Event As New EventHandler
        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return m_Event
            End Get
        End Property

        ' The bill batch-processing centre: lists the bill templates, with 帮助 and 关于; bills themselves are reached
        ' from 人事提醒's reports (ShowBill).
        Public Sub BillMgrCenter(ByVal Owner As Form, ByVal Title As String)
            Dim f As New FrameworkForm(Title)
            f.Name = "frmBillMgrCenter"
            f.ShowTable(Connection.GetDataTable("Select FFormID,FName,FUpdateTableName from t_m_form order by FFormID"))
            f.AddButton("cmdHelp", "帮助", Sub() m_Event.RaiseOnHelpClick(Me, New EventHandler.CommandClickEventArgs("", "cmdHelp", 0, Nothing)))
            f.AddButton("cmdAbout", "关于", Sub() m_Event.RaiseOnAboutClick(Me, New EventHandler.CommandClickEventArgs("", "cmdAbout", 0, Nothing)))
            f.ShowDialog(Owner)
            f.Dispose()
        End Sub

        ' Opens bill BillID of template TemplateID in the bill window.
        Public Sub ShowBill(ByVal TemplateID As String, Optional ByVal Show As FormShowConstants = FormShowConstants.Edit, Optional ByVal Mode As OperateModeEnum = OperateModeEnum.修改, Optional ByVal BillID As Object = Nothing, Optional ByVal a As Object = Nothing, Optional ByVal b As Object = Nothing, Optional ByVal c As Object = Nothing, Optional ByVal d As Object = Nothing)
            Dim dw As New DataWindow(Me, TemplateID, CInt(Val(BillID)))
            dw.ShowDialog()
            dw.Dispose()
        End Sub

        ' Lays out Grid's columns for the report ReportID (the columns of its source, t_r_main.FSourceString).
        Public Sub ContructGrid(ByVal ReportID As String, ByVal Grid As Object, ByVal QueryType As Easy.Win.EasyWhere.QueryTypeEnum, ByVal Level As Integer)
            Grid.Connection = Connection
            Grid.Cols.Clear()
            Dim Source As String = CStr(Easy.Win.EasyFC.IsNull(Connection.GetSingleValue("Select FSourceString from t_r_main Where FReportID=@p1", ReportID), ""))
            If Source = "" Then Exit Sub
            For Each c As DataColumn In Connection.GetDataTable("Select * from (" & Source & ") a Where 1=0").Columns
                Dim Col As Object = Grid.Cols.Add()
                Col.FieldName = c.ColumnName
                Col.Caption = c.ColumnName
            Next
        End Sub

        ' A bill window for the custom print template TemplateName: its rows of t_PrintTemplateField give the grid's
        ' columns (FType 0) and the input fields (FType 1, bound to FFieldName); the caller fills them.
        Public Function GetCustomPrintDataWindow(ByVal TemplateName As String) As DataWindow
            Dim dw As New DataWindow(Me, TemplateName, 0)
            Dim g As Easy.Win.EasyGrid = Nothing
            For Each r As DataRow In Connection.GetDataTable("Select FType,FFieldName,FCaption,FDataType from t_PrintTemplateField Where FName=@p1 Order by FIndex", TemplateName).Rows
                Dim FieldName As String = CStr(Easy.Win.EasyFC.IsNull(r("FFieldName"), ""))
                Dim Caption As String = CStr(Easy.Win.EasyFC.IsNull(r("FCaption"), ""))
                If CInt(r("FType")) = 0 Then
                    If g Is Nothing Then
                        g = New Easy.Win.EasyGrid
                        g.Connection = Connection
                        dw.m_Grids("Grid") = g
                    End If
                    Dim c As Easy.Win.EasyGrid.Column = g.Cols.Add()
                    c.FieldName = FieldName
                    c.Caption = Caption
                    c.Name = Caption
                    If Val(Easy.Win.EasyFC.IsNull(r("FDataType"), 1)) = 2 Then c.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Money
                Else
                    dw.AddField(FieldName, Caption, "", False, New Easy.Win.Input.EasyTextBox With {.DB_FieldName = FieldName})
                End If
            Next
            Return dw
        End Function

        ' Makes the print data of a bill window current before printing.
        Public Sub SetFormatPrintData(ByVal dw As DataWindow)
            dw.Validate()
        End Sub

        Friend ReadOnly Property Events As EventHandler
            Get
                Return m_Event
            End Get
        End Property
    End Class

    ' The bill window: the fields of the bill row, 保存 / 审核 / 反审核.
    Public Class DataWindow
        Inherits FieldsForm
        Public ReadOnly TemplateID As String
        Public UpdateTableName As String = ""
        Public CurBillID As Integer
        Private m_Bill As EasyBill
        Friend m_Grids As New Dictionary(Of String, Object)(StringComparer.OrdinalIgnoreCase)

        Friend Sub New(ByVal Bill As EasyBill, ByVal TemplateID As String, ByVal BillID As Integer)
            MyBase.New(TemplateID)
            Me.Name = "frmBill"
            m_Bill = Bill
            Me.TemplateID = TemplateID
            CurBillID = BillID
            If Bill.Connection Is Nothing Then Exit Sub
            Dim t As DataRow = Nothing
            Try
                t = Bill.Connection.GetSingleRow("Select FName,FUpdateTableName from t_m_form Where FFormID=@p1", TemplateID)
            Catch
            End Try
            If t Is Nothing Then Exit Sub
            Me.Text = CStr(t("FName"))
            UpdateTableName = CStr(Easy.Win.EasyFC.IsNull(t("FUpdateTableName"), ""))
            If UpdateTableName = "" OrElse BillID = 0 Then Exit Sub
            Dim r As DataRow = Bill.Connection.GetSingleRow("Select * from " & UpdateTableName & " Where FBillID=" & BillID)
            If r Is Nothing Then Exit Sub
            For Each c As DataColumn In r.Table.Columns
                AddField(c.ColumnName, c.ColumnName, CStr(Easy.Win.EasyFC.IsNull(r(c), "")), False, New Easy.Win.Input.EasyTextBox With {.DB_FieldName = c.ColumnName})
            Next
            ' The detail rows of a bill of "<X>_Base" (the rows of "<X>_Detail" with its FBillID) in the grid "Detail".
            If UpdateTableName.EndsWith("_Base", StringComparison.OrdinalIgnoreCase) Then
                Dim d As DataTable = Nothing
                Try
                    d = Bill.Connection.GetDataTable("Select * from " & UpdateTableName.Substring(0, UpdateTableName.Length - 5) & "_Detail Where FBillID=" & BillID)
                Catch
                End Try
                If d IsNot Nothing Then
                    Dim g As New Easy.Win.EasyGrid
                    For Each c As DataColumn In d.Columns
                        Dim gc As Easy.Win.EasyGrid.Column = g.Cols.Add()
                        gc.FieldName = c.ColumnName
                        gc.Caption = c.ColumnName
                    Next
                    g.Rows.Count = d.Rows.Count
                    For i As Integer = 0 To d.Rows.Count - 1
                        For j As Integer = 0 To d.Columns.Count - 1
                            g.Item(i, j) = d.Rows(i)(j)
                        Next
                    Next
                    m_Grids("Detail") = g
                End If
            End If
            ' 保存 writes the changed fields of the bill row, then AfterSave.
            AddHandler Accept, Sub(s As Object, e As System.ComponentModel.CancelEventArgs)
                                   For Each c As DataColumn In r.Table.Columns
                                       Dim v As String = Me.Controls(c.ColumnName).Text
                                       If c.ColumnName <> "FBillID" AndAlso v <> CStr(Easy.Win.EasyFC.IsNull(r(c), "")) Then
                                           m_Bill.Connection.Execute("Update " & UpdateTableName & " Set " & c.ColumnName & "=@p1 Where FBillID=@p2", If(v = "", CObj(DBNull.Value), v), CurBillID)
                                       End If
                                   Next
                                   m_Bill.Events.RaiseAfterSave(m_Bill, New EventHandler.AfterSaveEventArgs(TemplateID, CurBillID, Me))
                               End Sub
            ' 审核 / 反审核: the bill command (CommandClick), then its default action unless the handler undid it: through
            ' the template's approval flow when it has one (EasyOA.BillExamine), then checked/unchecked.
            Dim y As Integer = btnOK.Top
            For Each Cmd As String() In {New String() {"cmdCheck", "审核"}, New String() {"cmdUnCheck", "反审核"}}
                Dim b As New Button With {.Name = Cmd(0), .Text = Cmd(1), .Location = New Point(If(Cmd(0) = "cmdCheck", 12, 95), y), .Size = New Size(75, 23)}
                Dim Name As String = Cmd(0)
                AddHandler b.Click, Sub()
                                        Dim e As New EventHandler.CommandClickEventArgs(TemplateID, Name, CurBillID, Me)
                                        m_Bill.Events.RaiseCommandClick(m_Bill, e)
                                        If e.UnDoDefault Then Exit Sub
                                        If Not Easy.Win.OA.EasyOA.BillExamine(m_Bill.Connection, m_Bill.UserID, TemplateID, CurBillID, Me, Name = "cmdCheck") Then Exit Sub
                                        If Name = "cmdCheck" Then Check(1) Else UnCheck(1)
                                    End Sub
                Me.Controls.Add(b)
            Next
        End Sub

        ' The bill's input fields (Easy.Win.Input controls) and the other controls.
        Public ReadOnly Property ControlsList As IEnumerable
            Get
                Return Me.Controls
            End Get
        End Property

        ' The detail grid named Name (the first one when Name is empty), or Nothing.
        Public ReadOnly Property Grid(Optional ByVal Name As String = "") As Object
            Get
                If Name = "" Then
                    For Each g As Object In m_Grids.Values
                        Return g
                    Next
                    Return Nothing
                End If
                If m_Grids.ContainsKey(Name) Then Return m_Grids(Name)
                Return Nothing
            End Get
        End Property

        ' The input control of the head field Name, or Nothing.
        Public Function BaseItemEditor(ByVal Name As String) As Object
            Return Me.Controls(Name)
        End Function

        Public Property ItemValue(ByVal FieldName As String) As Object
            Get
                Dim c As Control = Me.Controls(FieldName)
                If c Is Nothing Then Return Nothing
                Return c.Text
            End Get
            Set(ByVal Value As Object)
                Dim c As Control = Me.Controls(FieldName)
                If c IsNot Nothing Then c.Text = CStr(Value)
            End Set
        End Property

        ' Checks (Level) the bill: FCheck<Level>=1, then AfterCheck.
        Public Sub Check(ByVal Level As Integer)
            m_Bill.Connection.Execute("Update " & UpdateTableName & " Set FCheck" & Level & "=1 Where FBillID=" & CurBillID)
            m_Bill.Events.RaiseAfterCheck(m_Bill, New EventHandler.CheckEventArgs(TemplateID, CurBillID, Level, Me))
        End Sub

        Public Sub UnCheck(ByVal Level As Integer)
            m_Bill.Connection.Execute("Update " & UpdateTableName & " Set FCheck" & Level & "=0 Where FBillID=" & CurBillID)
            m_Bill.Events.RaiseAfterUnCheck(m_Bill, New EventHandler.CheckEventArgs(TemplateID, CurBillID, Level, Me))
        End Sub
    End Class

    Public Class EventHandler
        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public ReadOnly TemplateID As String
            Public ReadOnly CommandName As String
            Public ReadOnly BillID As Integer
            Public ReadOnly DataWindow As DataWindow
            Public UnDoDefault As Boolean
            Public Sub New(ByVal TemplateID As String, ByVal CommandName As String, ByVal BillID As Integer, ByVal DataWindow As DataWindow)
                Me.TemplateID = TemplateID
                Me.CommandName = CommandName
                Me.BillID = BillID
                Me.DataWindow = DataWindow
            End Sub
        End Class
        Public Class CheckEventArgs
            Inherits System.EventArgs
            Public ReadOnly TemplateID As String
            Public ReadOnly BillID As Integer
            Public ReadOnly Level As Integer
            Public ReadOnly DataWindow As DataWindow
            Public Sub New(ByVal TemplateID As String, ByVal BillID As Integer, ByVal Level As Integer, ByVal DataWindow As DataWindow)
                Me.TemplateID = TemplateID
                Me.BillID = BillID
                Me.Level = Level
                Me.DataWindow = DataWindow
            End Sub
        End Class
        Public Class CancelEventArgs
            Inherits System.ComponentModel.CancelEventArgs
            Public TemplateID As String
            Public BillID As Integer
        End Class
        Public Class AfterSaveEventArgs
            Inherits System.EventArgs
            Public ReadOnly TemplateID As String
            Public ReadOnly BillID As Integer
            Public ReadOnly DataWindow As DataWindow
            Public Sub New(ByVal TemplateID As String, ByVal BillID As Integer, ByVal DataWindow As DataWindow)
                Me.TemplateID = TemplateID
                Me.BillID = BillID
                Me.DataWindow = DataWindow
            End Sub
        End Class

        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event CommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event AfterSave(ByVal sender As Object, ByVal e As AfterSaveEventArgs)
        Public Event AfterCheck(ByVal sender As Object, ByVal e As CheckEventArgs)
        Public Event AfterUnCheck(ByVal sender As Object, ByVal e As CheckEventArgs)
        Public Event AfterCheck1(ByVal sender As Object, ByVal e As CancelEventArgs)

        Friend Sub RaiseOnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnHelpClick(sender, e)
        End Sub
        Friend Sub RaiseOnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnAboutClick(sender, e)
        End Sub
        Friend Sub RaiseCommandClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent CommandClick(sender, e)
        End Sub
        Friend Sub RaiseAfterSave(ByVal sender As Object, ByVal e As AfterSaveEventArgs)
            RaiseEvent AfterSave(sender, e)
        End Sub
        Friend Sub RaiseAfterCheck(ByVal sender As Object, ByVal e As CheckEventArgs)
            RaiseEvent AfterCheck(sender, e)
            Dim c As New CancelEventArgs
            c.TemplateID = e.TemplateID
            c.BillID = e.BillID
            If e.Level = 1 Then RaiseEvent AfterCheck1(sender, c)
        End Sub
        Friend Sub RaiseAfterUnCheck(ByVal sender As Object, ByVal e As CheckEventArgs)
            RaiseEvent AfterUnCheck(sender, e)
        End Sub
    End Class
End Namespace
