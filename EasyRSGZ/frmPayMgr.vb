' Shows and edits one month's pay rows for one pay project at a time. Load reads the saved sort
' order, binds the grid to CnnAccount, fills the tree through BasicNodeTreeView1_AfterLoadRoot
' with the projects that have a gz_projects_pay row for Year and Month, and then raises the
' manage-form load event. Selecting a node rebuilds the grid's columns, query, permissions and
' check state whenever the project changes, then retrieves rows, narrowed to a department group
' for child nodes. SetCheckState ties editing and the commands to the period's check flag, and
' EasyGrid1_ItemChanged writes each edited cell straight back to gz_pay. Year and Month have to be
' set before loading; with Year at zero or less the tree stays empty.
Imports Easy.Win
Imports Easy.Win.EasyUser.EventHandler
Imports Easy.Win.EasyBase
Imports Easy.Win.EasyInput
Imports Easy.Win.EasyGrid
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1Command
Imports C1.C1Excel
Imports System.Data.OleDb

Partial Friend Class frmPayMgr
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Year and Month form the pay period that every query here filters on.
    ''' </summary>
    Friend Year As Short
    Friend Month As Short
    ''' <summary>
    ''' Project whose node is selected when the tree is filled.
    ''' </summary>
    Friend EditProjID As Short
    ''' <summary>
    ''' Project of the selected node, used in every gz_pay query and in every permission key built
    ''' here.
    ''' </summary>
    Private ProjID As Short
    Private ProjName As String
    ''' <summary>
    ''' Result of the input permission check; SetCheckState allows editing only when this is True
    ''' and the period is not checked.
    ''' </summary>
    Private Editable As Boolean
    ''' <summary>
    ''' Saved sort clause; when empty, retrievals sort by "t.FCode,b.FCode".
    ''' </summary>
    Private strOrderBy As String
    Private WithEvents SkinEvent As Easy.Win.EasyUser.EventHandler
    ''' <summary>
    ''' Department filter from the last child-node selection, cleared when a root node is selected;
    ''' FilterMsg is shown in stbHelp.
    ''' </summary>
    Dim FilterMsg As String
    Dim Filter As String
    Friend WithEvents BasicNodeTreeView1 As Easy.Win.EasyBase.BasicNodeTreeView
    Friend WithEvents EasyGrid1 As Easy.Win.EasyGrid
    Friend WithEvents C1CommandHolder1 As C1.Win.C1Command.C1CommandHolder
    Friend WithEvents cmdReCalculate As C1.Win.C1Command.C1Command
    Friend WithEvents cmdChangeAll As C1.Win.C1Command.C1Command
    Friend WithEvents cmdGridSet As C1.Win.C1Command.C1Command
    Friend WithEvents cmdCheck As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUnCheck As C1.Win.C1Command.C1Command
    Friend WithEvents cmdAddEmployee As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelEmployee As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData0 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData1 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdDelEmployeeAll As C1.Win.C1Command.C1Command
    Friend WithEvents stbHelp As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbOrderBy As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents cmdReadData2 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData3 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadHisColumn As C1.Win.C1Command.C1Command
    Friend WithEvents cmdImportFromExcel As C1.Win.C1Command.C1Command
    Friend WithEvents cmdUpdateEmpData As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadAllData As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadDefaultColumn As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData4 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData5 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData6 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData7 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData8 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData9 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData10 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData11 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData12 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData13 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData14 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdReadData15 As C1.Win.C1Command.C1Command
    Friend WithEvents cmdOAExamine As C1.Win.C1Command.C1Command
    Friend WithEvents cmdOAExamineDetail As C1.Win.C1Command.C1Command
    Friend WithEvents cmdOAUnExamine As C1.Win.C1Command.C1Command
    Friend WithEvents cmdShowPayTotalReport As C1.Win.C1Command.C1Command
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Reapplies the skin to this form whenever the skin changes elsewhere.
    ''' </summary>
    Private Sub SkinEvent_SkinChanged(sender As Object, e As SkinChangedEventArgs) Handles SkinEvent.SkinChanged
        EasyUser.SetSkin(Me)
    End Sub

    ''' <summary>
    ''' Value True means the period is checked. Because Not binds tighter than And, editing is (Not
    ''' Value) And Editable: Value=False with Editable=True allows editing, while Value=True blocks
    ''' it whatever Editable is. Every data-changing command follows that result.
    ''' </summary>
    Private Sub SetCheckState(ByVal Value As Boolean)
        cmdCheck.Visible = Not Value
        cmdUnCheck.Visible = Value

        EasyGrid1.AllowEditing = Not Value And Editable

        cmdChangeAll.Enabled = EasyGrid1.AllowEditing
        cmdReCalculate.Enabled = EasyGrid1.AllowEditing
        cmdAddEmployee.Enabled = EasyGrid1.AllowEditing
        cmdDelEmployee.Enabled = EasyGrid1.AllowEditing
        cmdDelEmployeeAll.Enabled = EasyGrid1.AllowEditing

        cmdReadHisColumn.Enabled = EasyGrid1.AllowEditing
        cmdReadData0.Enabled = EasyGrid1.AllowEditing
        cmdReadData1.Enabled = EasyGrid1.AllowEditing
        cmdReadData2.Enabled = EasyGrid1.AllowEditing
        cmdReadData3.Enabled = EasyGrid1.AllowEditing
        cmdReadData4.Enabled = EasyGrid1.AllowEditing
        cmdReadData5.Enabled = EasyGrid1.AllowEditing
        cmdReadData6.Enabled = EasyGrid1.AllowEditing
        cmdReadData7.Enabled = EasyGrid1.AllowEditing
        cmdReadData8.Enabled = EasyGrid1.AllowEditing
        cmdReadData9.Enabled = EasyGrid1.AllowEditing
        cmdReadData10.Enabled = EasyGrid1.AllowEditing
        cmdReadData11.Enabled = EasyGrid1.AllowEditing
        cmdReadData12.Enabled = EasyGrid1.AllowEditing
        cmdReadData13.Enabled = EasyGrid1.AllowEditing
        cmdReadData14.Enabled = EasyGrid1.AllowEditing
        cmdReadData15.Enabled = EasyGrid1.AllowEditing
        cmdReadData16.Enabled = EasyGrid1.AllowEditing

        ' Commands are matched on the first four characters of Category, so any category beginning
        ' with "User" follows the editing state too.
        For Each Command As C1.Win.C1Command.C1Command In C1CommandHolder1.Commands
            If Strings.Left(Command.Category, 4) = "User" Then
                Command.Enabled = EasyGrid1.AllowEditing
            End If
        Next
        cmdReadAllData.Enabled = EasyGrid1.AllowEditing
        cmdImportFromExcel.Enabled = EasyGrid1.AllowEditing
        cmdUpdateEmpData.Enabled = EasyGrid1.AllowEditing
        cmdReadDefaultColumn.Enabled = EasyGrid1.AllowEditing
        ' The OA commands work the other way round: they are enabled only once the period is
        ' checked. Their visibility is set in BasicNodeTreeView1_AfterSelect.
        cmdOAExamine.Enabled = Value
        cmdOAUnExamine.Enabled = Value
        cmdOAExamineDetail.Enabled = Value
    End Sub
    ''' <summary>
    ''' The sort order is read first so that the first retrieval uses it. The grid gets its
    ''' connection before the tree is filled, because filling the tree selects a node and retrieves
    ''' rows.
    ''' </summary>
    Private Sub frmPayMgr_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        EasyUser.SetSkin(Me)
        Dim OrderByDescription As String = ""
        ' OrderByDescription receives the readable form for the status bar; an empty clause leaves
        ' the label as it is.
        strOrderBy = GetOrderBy("gz_data_filter", Easy.Win.EasyWhere.QueryTypeEnum.表间查询, OrderByDescription)
        If strOrderBy <> "" Then
            stbOrderBy.Text = "排序:" + OrderByDescription
        End If
        EasyGrid1.Connection = CnnAccount

        ' Fills the tree by calling the handler directly.
        BasicNodeTreeView1_AfterLoadRoot(BasicNodeTreeView1, e)

        ' ProjID here is whatever the node selection above has set.
        Dim LoadArgs As New EventHandler.ManageFormLoadEventArgs
        LoadArgs.ProjID = ProjID
        LoadArgs.Grid = EasyGrid1
        IEventHandler.RaiseEventManageFormLoad(Me, LoadArgs)
        LoadArgs = Nothing

        ' The total report command is shown only when exactly one t_r_main row has the report ID
        ' gz_Month_Total.
        cmdShowPayTotalReport.Visible = (CnnMain.GetSingleValue("Select count(*) from t_r_main where FReportID='gz_Month_Total'") = 1)
    End Sub

    ''' <summary>
    ''' Builds one root node per project with pay data for the period, ordered by the project's
    ''' FIndex.
    ''' </summary>
    Private Sub BasicNodeTreeView1_AfterLoadRoot(ByVal sender As Object, ByVal e As System.EventArgs)
        If Year <= 0 Then Exit Sub
        Dim dt As DataTable
        Dim row As DataRow
        Dim Node As TreeNode
        dt = CnnAccount.GetDataTable("Select a.FProjID,b.FProjName from Gz_Projects_pay a left outer join Gz_Projects b on a.FProjID=b.FProjID " & _
                                                "Where FYear=" & CStr(Year) & " And FMonth=" & CStr(Month) & _
                                                " Order by b.FIndex")

        BasicNodeTreeView1.Nodes.Clear()
        For Each row In dt.Rows
            Node = BasicNodeTreeView1.Nodes.Add(row("FProjName"))
            ' StateImageKey holds the project ID, and the node Name combines "B0" with
            ' Employee_ItemClassID.
            Node.StateImageKey = row("FProjID")
            Node.Name = "B0" & Employee_ItemClassID
            ' The empty child lets the node be expanded before its real children exist.
            Node.Nodes.Add("")
            If row("FProjID") = EditProjID Then
                BasicNodeTreeView1.SelectedNode = Node
            End If
        Next
        BasicNodeTreeView1.SelectedNode.Expand()
    End Sub
    ''' <summary>
    ''' FinishEditing runs first so that a pending cell edit is saved through ItemChanged under the
    ''' old ProjID before ProjID changes.
    ''' </summary>
    Private Sub BasicNodeTreeView1_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        EasyGrid1.FinishEditing()

        Me.ProjID = GetProjID(e.Node)
        ' The tree's Tag keeps the last project ID, so columns, permissions and check state are
        ' rebuilt only when the project changes. Moving between department nodes of the same
        ' project only retrieves rows again.
        If BasicNodeTreeView1.Tag <> Me.ProjID Then
            BasicNodeTreeView1.Tag = Me.ProjID
            CreateCommandMenu()
            Me.ProjName = CnnAccount.GetSingleValue("Select FProjName from gz_Projects Where FProjID=" & ProjID)
            Text = CStr(Year) & "年" & Month & "月份工资数据管理－" & ProjName

            With EasyGrid1
                .RowNumberCaption = "序号"

                .Cols.Clear()

                ' FYear, FMonth, FProjID and FEmpID are marked DBKey and Update and are hidden in
                ' both views; together they identify a gz_pay row.
                Dim col As Easy.Win.EasyGrid.Column = .Cols.Add
                col.FieldName = "FYear"
                col.Caption = "年"
                col.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Number
                col.Update = True
                col.DBKey = True
                col.AllowEditing = False
                col.Visible = False
                col.Visible2 = False
                col = Nothing
                col = .Cols.Add
                col.FieldName = "FMonth"
                col.Caption = "月"
                col.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Number
                col.Update = True
                col.DBKey = True
                col.AllowEditing = False
                col.Visible = False
                col.Visible2 = False
                col = Nothing
                col = .Cols.Add
                col.FieldName = "FProjID"
                col.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Number
                col.Caption = "工资方案"
                col.Update = True
                col.DBKey = True
                col.AllowEditing = False
                col.Visible = False
                col.Visible2 = False
                col = Nothing
                ' FDeptName, FEmpCode and FEmpName come from the joined tables in SourceString;
                ' they are read-only and not marked Update.
                col = .Cols.Add
                col.FieldName = "FDeptName"
                col.Caption = "部门"
                col.AllowEditing = False
                col.Visible = False
                col = Nothing
                col = .Cols.Add
                col.FieldName = "FEmpID"
                col.FieldType = Easy.Win.EasyGrid.Column.FieldTypeEnum.Number
                col.Caption = "人员内码"
                col.Update = True
                col.DBKey = True
                col.AllowEditing = False
                col.Visible = False
                col.Visible2 = False
                col = Nothing
                col = .Cols.Add
                col.FieldName = "FEmpCode"
                col.Caption = "工号"
                col.AllowEditing = False
                col = Nothing
                col = .Cols.Add
                col.FieldName = "FEmpName"
                col.Caption = "姓名"
                col.AllowEditing = False
                col = Nothing
                col = .Cols.Add
                col.FieldName = "FSFZH"
                col.Caption = "身份证号"
                col.AllowEditing = False
                col.Visible = False
                col = Nothing
                col = .Cols.Add
                col.FieldName = "FBank"
                col.Caption = "银行"
                col.AllowEditing = False
                col.Visible = False
                col = Nothing
                col = .Cols.Add
                col.FieldName = "FGzkh"
                col.Caption = "银行帐号"
                col.AllowEditing = False
                col.Visible = False
                col = Nothing

                ' The table is joined to itself on project and column name to bring in FProtect.
                ' Only columns with a non-empty FColumnDesc are taken, in FIndex order.
                Dim dtColumns As DataTable = CnnAccount.GetDataTable("Select a.*,b.FProtect from gz_column a inner join gz_column b on a.FProjID=b.FProjID and a.FColumnName=b.FColumnName " & _
                                                           "Where a.FProjID=" & ProjID & " And a.FColumnDesc<>'' Order by a.FIndex")
                Dim row As DataRow
                Dim Visible As Boolean
                For Each row In dtColumns.Rows
                    col = .Cols.Add
                    col.FieldName = row("FColumnName")
                    col.FieldType = row("FDataType")
                    ' The caption falls back to FColumnDesc when FColumnCaption is empty, while
                    ' Name is always FColumnDesc.
                    If row("FColumnCaption") = "" Then
                        col.Caption = row("FColumnDesc")
                    Else
                        col.Caption = row("FColumnCaption")
                    End If
                    col.Name = row("FColumnDesc")
                    ' An FVisible column is shown outright unless it is protected. A protected
                    ' column needs the user's field-visibility permission for this project, and a
                    ' column without FVisible is hidden.
                    If row("FVisible") Then
                        If row("FProtect") Then
                            Visible = EasyUser.CheckEnabledBillDetailField("Sys-PayProject-" & ProjID, 0, row("FColumnName"), Easy.Win.EasyUser.Operate2Enum.Operate2_Visible)
                        Else
                            Visible = True
                        End If
                    Else
                        Visible = False
                    End If
                    col.Visible = Visible
                    col.Visible2 = Visible
                    ' Editing follows the same pattern, using FAllowEdit and the Modify
                    ' permission, and reuses the Visible variable.
                    If row("FAllowEdit") Then
                        If row("FProtect") Then
                            Visible = EasyUser.CheckEnabledBillDetailField("Sys-PayProject-" & ProjID, 0, row("FColumnName"), Easy.Win.EasyUser.Operate2Enum.Operate2_Modify)
                        Else
                            Visible = True
                        End If
                    Else
                        Visible = False
                    End If
                    col.AllowEditing = Visible
                    col.Update = True
                    ' Expressions beginning with "员工资料" are not set on the column; all others pass
                    ' through EasyWhere.SetSysPara first.
                    If Strings.Left(row("FColumnExpression"), 4) <> "员工资料" Then
                        col.Expression = EasyWhere.SetSysPara(row("FColumnExpression"))
                    End If
                    ' Money columns get a sum footer, right alignment and two decimals, so 12345.6
                    ' shows as 12,345.60.
                    If row("FDataType") = Easy.Win.EasyGrid.Column.FieldTypeEnum.Money Then
                        col.Footer1 = "sum"
                        col.TextAlign = Easy.Win.EasyGrid.Column.AlignEnum.RightCenter
                        col.Format = "#,##0.00"
                    End If
                    col = Nothing
                Next
                ' With several fixed header rows, each caption without "|" is repeated once per
                ' row; with FixedRows=2, "姓名" becomes "姓名|姓名". Captions that already contain "|"
                ' are left as they are.
                Dim FixedRows As Integer
                FixedRows = EasyGrid1.FlexGrid.Rows.Fixed
                If FixedRows > 1 Then
                    Dim i, j As Integer
                    Dim Caption As String
                    Dim S As String
                    For i = 0 To EasyGrid1.Cols.Count - 1
                        Caption = EasyGrid1.Cols(i).Caption
                        If InStr(Caption, "|") = 0 Then
                            S = Caption
                            For j = 1 To FixedRows - 1
                                S = S & "|" & Caption
                            Next
                            EasyGrid1.Cols(i).Caption = S
                        End If
                    Next
                    S = "序号"
                    For j = 1 To FixedRows - 1
                        S = S & "|序号"
                    Next
                    EasyGrid1.RowNumberCaption = S
                End If
                EasyGrid1.FooterText = "合计"
                ' Saved layout and the grid settings menu are keyed per project, so each project
                ' keeps its own layout.
                EasyUser.ReadGridSetting(EasyGrid1, "PayInput-" & ProjID, True, False, True, True)
                EasyUser.LoadGridSettingMenu(cmdGridSet, EasyGrid1, "PayInput-" & ProjID, True)

                ' The department shows its full path or its short name depending on the local
                ' setting, which defaults to "1" (full path). The left joins keep pay rows that
                ' have no matching employee or department.
                .SourceString = "Select " & IIf(EasyUser.ReadLocalValue("EasyBase-ShowNodeDataFullPath-02", "1") = "1", "t.FFullName", "t.FName") & " as FDeptName,b.FCode as FEmpCode,b.FName as FEmpName,b.FSFZH," & _
                                "gz_pay.* from gz_pay left outer join t_Employee b on gz_pay.FEmpID=b.FID  left outer join Base_Dept t on gz_pay.FDeptID=t.FID Where " & _
                                "gz_pay.FYear=" & Year & " And gz_pay.FMonth=" & Month & " And gz_pay.FProjID=" & ProjID

                ' FRecordViewProtect 1 limits rows to departments the user may view, and rows with
                ' FDeptID=0 always pass. A value of 2 limits rows to employees the user may view;
                ' any other value adds no condition.
                Dim Value As Object
                Value = CnnAccount.GetSingleValue("Select FRecordViewProtect from t_ItemClass Where FSQLTableName='t_Employee'")
                If Value = 1 Then
                    .SourceString = .SourceString & " And (gz_pay.FDeptID=0 or dbo.OperateAllow(t.FViewableUsers," & UserID & ")=1)"
                ElseIf Value = 2 Then
                    .SourceString = .SourceString & " And dbo.OperateAllow(b.FViewableUsers," & UserID & ")=1"
                End If
                ' A user who may view but lacks the cmdInput command sees the data read-only.
                ' Without view permission the grid is reset and " And 1<>1" makes every retrieval
                ' return no rows.
                If EasyUser.CheckEnabledBillView("Sys-PayProject-" & ProjID, False) Then
                    Editable = EasyUser.CheckEnabledBillCommand("Sys-PayProject-" & ProjID, "cmdInput")
                    If Editable = False Then
                        .AllowEditing = False
                        Me.Text = Me.Text & "（没有录入权限，数据只读）"
                    Else
                        .AllowEditing = True
                    End If
                Else
                    Editable = False
                    EasyGrid1.Reset()
                    MsgBox("对不起，您没有" & ProjName & "数据的查看权限！", MsgBoxStyle.Exclamation, ApplicationTitle)
                    Text = Text & "（没有查看权限）"
                    .SourceString = .SourceString & " And 1<>1"
                    .AllowEditing = False
                End If
                ' Retrieve is called below with an extra condition and then a sort clause,
                ' matching the two @ markers.
                .SourceString = .SourceString & " @ order by @"
            End With

            ' Without an OA document entry (FSrcType=4) for this project, check and uncheck keep
            ' their own captions and the OA commands are hidden. With one, they act as submit and
            ' withdraw, and the OA commands are shown.
            If CnnMain.GetSingleValue("Select count(*) from t_OA_DocInfo Where FSrcType=4 And FSrcID='Sys-PayProject-" & ProjID & "'") = 0 Then
                cmdCheck.Text = "审核"
                cmdUnCheck.Text = "弃审"
                cmdOAExamine.Visible = False
                cmdOAUnExamine.Visible = False
                cmdOAExamineDetail.Visible = False
            Else
                cmdCheck.Text = "提交"
                cmdUnCheck.Text = "撤回"
                cmdOAExamine.Visible = True
                cmdOAUnExamine.Visible = True
                cmdOAExamineDetail.Visible = True
            End If

            ' A missing FCheck counts as 0, which means unchecked and allows editing.
            If CnnAccount.GetSingleValue("Select isnull(FCheck,0) from gz_projects_pay Where FYear=" & Year & " And FMonth=" & Month & " And FProjID=" & ProjID) = 0 Then
                SetCheckState(False)
            Else
                SetCheckState(True)
            End If
        End If
        ' A root node retrieves every row of the project, and this runs on each selection, so
        ' clicking the same node again refreshes. A child node filters by department key prefix,
        ' so key "001" also matches "00102". If the child's group key is empty, both the grid and
        ' the filter are left as they were.
        If e.Node.Parent Is Nothing Then
            EasyGrid1.Retrieve("", IIf(strOrderBy = "", "t.FCode,b.FCode", strOrderBy))
            Filter = ""
            FilterMsg = ""
        Else
            If BasicNodeTreeView1.SelectedGroupNodeKey <> "" Then
                EasyGrid1.Retrieve("And t.FNodeKey like '" & BasicNodeTreeView1.SelectedGroupNodeKey & "%'", IIf(strOrderBy = "", "t.FCode,b.FCode", strOrderBy))
                Filter = "t.FNodeKey like '" & BasicNodeTreeView1.SelectedGroupNodeKey & "%'"
                FilterMsg = "部门=" & BasicNodeTreeView1.SelectedNode.Text
            End If
        End If
        stbHelp.Text = FilterMsg
    End Sub
    Private Sub EasyGrid1_ItemChanged(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.ItemChangedEventArgs)
        ' Changes are written only while the grid's Tag is empty. A recalculation or a read sets
        ' it ("ReCalculate", "sys") and saves through Update instead.
        If CStr(EasyGrid1.Tag) <> "" Then
            Exit Sub
        End If
        ' A number column is written with the "R" format in invariant culture, so the decimal
        ' separator is always a dot and 1234.5 is sent as 1234.5. A blank or non-numeric entry
        ' makes CDbl throw, and the error is reported below. Text values are quoted after
        ' SQLEncode.
        Try
            Dim Value As String
            If EasyGrid1.Cols(e.Col).FieldType = EasyGrid.Column.FieldTypeEnum.Number Then
                Value = CDbl(e.NewValue).ToString("R", System.Globalization.CultureInfo.InvariantCulture)
            Else
                Value = "'" & Easy.Win.EasyFC.SQLEncode(e.NewValue) & "'"
            End If
            ' The target row is identified by ProjID, the row's FEmpID, Year and Month, which are
            ' the same keys the grid marks as DBKey.
            CnnAccount.Execute("Update gz_pay set " & EasyGrid1.Cols(e.Col).FieldName & "=" & Value & _
                                " Where FProjID=" & ProjID & " And FEmpID=" & CStr(EasyGrid1.Item(e.Row, "FEmpID")) & _
                                " And FYear=" & Year & " And FMonth=" & Month)
            ' Clearing the cell and row states after a successful write stops a later grid Update
            ' from saving the same change again. After a failure the states stay modified.
            EasyGrid1.ItemState(e.Row, e.Col) = EasyGrid.ModifiedStateEnum.None
            EasyGrid1.ItemState(e.Row) = EasyGrid.ModifiedStateEnum.None
        Catch ex As Exception
            MsgBox("保存工资数据错误，信息：" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Closing first commits the last cell edit so it reaches ItemChanged and is saved.
    ''' </summary>
    Private Sub frmPayMgr_Closed(ByVal sender As Object, ByVal e As System.EventArgs)
        Me.EasyGrid1.FinishEditing()
    End Sub
End Class
