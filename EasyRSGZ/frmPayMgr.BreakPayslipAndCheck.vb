' Lays out the pay table for printing as multi-line payslips, and handles the pay manager's
' toolbar commands. SetBreakGztGrid reads the saved break columns for the current project from
' t_r_syspara. It then turns each row of EasyGrid1 into several caption/value row pairs in the
' print grid, and the preview events let the user change the break columns and rebuild that grid.
' The other handlers filter and reload EasyGrid1, recalculate it, open bulk-change and
' grid-setting dialogs, and check the month's pay. Checking can carry each employee's gz_Less
' balance into the standard table and the next month inside one CnnAccount transaction. ProjID,
' Year and Month select the data throughout.
Imports Easy.Win.EasyUser.BasicModule1
Imports Easy.Win.EasyGrid.BasicModule1
Imports Easy.Win.EasyBase.BasicModule1
Imports Easy.Win.EasyPrint.BasicModule1
Imports Easy.Win.EasyUser
Imports Easy.Win.EasyWhere
Imports Easy.Win
Imports System.Windows.Forms
Partial Friend Class frmPayMgr
    Inherits System.Windows.Forms.Form

    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents C1ToolBar1 As C1.Win.C1Command.C1ToolBar
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents stbCount As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents stbState As System.Windows.Forms.ToolStripStatusLabel
    ''' <summary>
    ''' Shown below the grid-settings toolbar button by cmdGridSet_DropDownClicked.
    ''' </summary>
    Friend WithEvents cmdGridSetMenu As C1.Win.C1Command.C1ContextMenu

    ''' <summary>
    ''' Fills Grid with one block per EasyGrid1 row: a caption row and a value row for each printed
    ''' line. A new line starts whenever the next saved break column is reached. Visible gz_ columns
    ''' go into consecutive slot columns starting at gz_01, and the last column is kept for the
    ''' signature.
    ''' </summary>
    Sub SetBreakGztGrid(ByVal Grid As Easy.Win.EasyGrid)
        Dim sChecks() As String
        ' Rows come back ordered by FKey, and each entry is matched only after the previous one
        ' has matched. An entry whose column lies before the previous entry's column in EasyGrid1
        ' is therefore never reached.
        Dim CheckTable As DataTable = CnnMain.GetDataTable("Select FValue from t_r_syspara Where FKey like '折行工资列-zhgzt-" & ProjID & "-%' Order by FKey")
        If CheckTable.Rows.Count > 0 Then
            ' With no saved rows, sChecks stays Nothing and every employee prints on a single
            ' line.
            ReDim sChecks(CheckTable.Rows.Count - 1)
            For i As Integer = 0 To CheckTable.Rows.Count - 1
                sChecks(i) = CheckTable.Rows(i)("FValue")
            Next
        End If
        CheckTable.Dispose()
        CheckTable = Nothing

        ' Number of printed lines per employee, e.g. two break columns give 3 lines.
        Dim rowsSingleCount As Short = 1
        If Not sChecks Is Nothing Then
            rowsSingleCount = sChecks.Length + 1
        End If

        Dim nChecked As Short = 0
        With Grid

            .Reset()
            Dim OrderCol As Integer = .Cols.IndexOf("FOrder", False)
            Dim MaxRows As Integer = 0
            ' j is the next free slot column on the current line; JBegin lets each new line
            ' restart at gz_01.
            Dim nGZRow As Integer = 0, j As Integer = .Cols.IndexOf("gz_01", True)
            Dim JBegin As Integer = j

            ' Two rows per line, used as an upper bound, e.g. 10 employees with 2 breaks give 60
            ' rows. Breaks never reached leave trailing rows empty.
            .Rows.Count = EasyGrid1.Rows.Count * rowsSingleCount * 2
            For r0 = 0 To EasyGrid1.Rows.Count - 1
                For i = 0 To EasyGrid1.Cols.Count - 1
                    If Strings.Left(EasyGrid1.Cols(i).FieldName, 3) = "gz_" Then
                        If EasyGrid1.Cols(i).Visible Then
                            ' nChecked is the index of the break column expected next for this
                            ' employee.
                            If Not sChecks Is Nothing AndAlso nChecked < sChecks.Length Then
                                If EasyGrid1.Cols(i).FieldName = sChecks(nChecked) Then
                                    ' Moves to the next caption/value row pair, i.e. the next
                                    ' printed line.
                                    nGZRow += 2
                                    ' Despite its name, MaxRows holds the highest slot column
                                    ' index reached on any line; it decides which slot columns to
                                    ' hide.
                                    If j > MaxRows Then
                                        MaxRows = j
                                    End If
                                    j = JBegin
                                    nChecked += 1

                                    If OrderCol >= 0 Then
                                        .Item(nGZRow, OrderCol) = r0 + 1
                                        .Item(nGZRow + 1, OrderCol) = r0 + 1
                                    End If

                                    ' Continuation lines get a tab in the signature cell of both
                                    ' rows; only the line holding non-gz_ columns gets the
                                    ' caption.
                                    .Item(nGZRow, .Cols.Count - 1, , True) = vbTab
                                    .Item(nGZRow + 1, .Cols.Count - 1, , True) = vbTab

                                    ' Repeats each non-gz_ value on the new line in both rows,
                                    ' without captions, so every line of a payslip carries the
                                    ' employee's identifying fields.
                                    For ic = 0 To EasyGrid1.Cols.Count - 1
                                        If Strings.Left(EasyGrid1.Cols(ic).FieldName, 3) <> "gz_" Then
                                            Dim CIndex As Integer = .Cols.IndexOf(EasyGrid1.Cols(ic).FieldName, False)

                                            If CIndex >= 0 Then
                                                .Item(nGZRow, CIndex) = EasyGrid1.ItemDisplay(r0, ic)
                                                .Item(nGZRow + 1, CIndex) = EasyGrid1.ItemDisplay(r0, ic)
                                            End If
                                        End If
                                    Next

                                    ' Reprocesses this same column. nChecked has already moved on,
                                    ' so it no longer matches and is written as the first slot of
                                    ' the new line.
                                    i -= 1
                                    Continue For
                                End If
                            End If

                            ' Once the line runs out of columns (the last one is the
                            ' signature's), the rest of this employee's columns, including
                            ' non-gz_ ones, are not written.
                            If j < .Cols.Count - 1 Then
                                ' Caption goes in the upper row of the pair, the displayed value
                                ' in the lower row.
                                .Item(nGZRow, j) = EasyGrid1.Cols(i).Caption
                                .Item(nGZRow + 1, j) = EasyGrid1.ItemDisplay(r0, i)
                                j += 1
                            Else
                                Exit For
                            End If
                        End If
                    Else
                        ' Non-gz_ columns land in the same-named column of Grid on the current
                        ' line and also fill the order and signature headers.
                        If OrderCol >= 0 Then
                            .Item(nGZRow, OrderCol) = "序号"
                            .Item(nGZRow + 1, OrderCol) = r0 + 1
                        End If
                        .Item(nGZRow, .Cols.Count - 1, , True) = "签字"
                        .Item(nGZRow + 1, .Cols.Count - 1, , True) = vbTab

                        Dim CIndex As Integer = .Cols.IndexOf(EasyGrid1.Cols(i).FieldName, False)
                        If CIndex >= 0 Then
                            .Item(nGZRow, CIndex) = EasyGrid1.Cols(i).Caption
                            .Item(nGZRow + 1, CIndex) = EasyGrid1.ItemDisplay(r0, i)
                        End If
                    End If
                Next

                ' Leaves the last line pair so the next employee starts below it. With 2 breaks
                ' reached, nGZRow goes 0, 2, 4, then 6 for the next employee.
                nGZRow += 2
                If j > MaxRows Then
                    MaxRows = j
                End If
                j = JBegin
                nChecked = 0
            Next

            ' Hides slot columns no line used, from the first unused index up to the one before
            ' the last; the signature column stays visible.
            For i = MaxRows To .Cols.Count - 2
                .Cols(i).Visible = False
            Next
        End With

        ' Block height per employee for the print engine, e.g. 3 lines give 6.
        EasyPrint.SingleRows = rowsSingleCount * 2
    End Sub
    Private Sub PrintEvent_PreviewCommandClick(ByVal sender As Object, ByVal e As Easy.Win.EasyPrint.EventHandler.PreviewCommandClickEventArgs) Handles PrintEvent.PreviewCommandClick
        ' Only table-style templates whose PrintID starts with "zhgzt-" are break-line payslips;
        ' PreviewFormLoad applies the same test.
        If e.PrintTypeID = Easy.Win.EasyPrint.PrintTemplateTypeEnum.表样 AndAlso Strings.Left(e.PrintID, 6) = "zhgzt-" Then
            Select Case e.CommandName
                Case "cmdSetBreakColumn"
                    Dim dlg = New frmGztBreakSet
                    dlg.PrintID = e.PrintID
                    If dlg.ShowDialog = Windows.Forms.DialogResult.OK Then
                        ' The grid is rebuilt and the document regenerated only when the dialog
                        ' returns OK.
                        SetBreakGztGrid(e.PrintObject(0).obj)
                        e.ReGenerateDocument = True
                    End If
                    dlg.Dispose()
                    dlg = Nothing
            End Select
        End If
    End Sub
    Private Sub PrintEvent_PreviewFormLoad(ByVal sender As Object, ByVal e As Easy.Win.EasyPrint.EventHandler.PreviewFormLoadEventArgs) Handles PrintEvent.PreviewFormLoad
        If e.PrintTypeID = Easy.Win.EasyPrint.PrintTemplateTypeEnum.表样 AndAlso Strings.Left(e.PrintID, 6) = "zhgzt-" Then
            ' The command name must match the Case in PreviewCommandClick for the button to do
            ' anything.
            e.Commands.AddCommand("cmdSetBreakColumn", "折行列设置", 4, ImageList1.Images("BreakColumnSet"))
        End If
    End Sub
    ''' <summary>
    ''' True previews, False prints directly.
    ''' </summary>
    Private Sub cmdPreview_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Print(True)
    End Sub
    Private Sub cmdPrint_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Print(False)
    End Sub
    Private Sub cmdFind_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' The filter field list is rebuilt on each search so it mirrors the gz_ columns whose
        ' Visible2 is set. FIndex is the grid index plus 100.
        CnnMain.Execute("Delete from t_r_sql_query_field Where FQueryID='gz_data_filter' And FQueryType=2 And FFieldName like 'gz_%'")
        For i As Integer = 0 To EasyGrid1.Cols.Count - 1
            If Strings.Left(EasyGrid1.Cols(i).FieldName, 3) = "gz_" AndAlso EasyGrid1.Cols(i).Visible2 Then
                CnnMain.Execute("Insert Into t_r_sql_query_field(FQueryID,FQueryType,FIndex,FTableAlias,FFieldName,FDataType,FCaption,FFilter,FSort,FEditMask,FSrcTable,FSourceString,FSrcField,FFilterField,FDisplayField,FColumnInfo)values('gz_data_filter',2," & (i + 100) & ",'gz_pay','" & EasyGrid1.Cols(i).FieldName & "'," & EasyGrid1.Cols(i).FieldType & ",'" & EasyGrid1.Cols(i).Name & "',1,3,'','','','','','','')")
            End If
        Next

        ' Nothing changes unless the filter dialog returns True.
        If EasyWhere.GetWhere("gz_data_filter", QueryTypeEnum.表间查询, Nothing, False, Nothing) Then
            strOrderBy = EasyWhere.OrderByString
            If strOrderBy = "" Then
                stbOrderBy.Text = "排序:部门,工号"
            Else
                stbOrderBy.Text = "排序:" & EasyWhere.OrderByDepiction
            End If

            ' The root node clears the department filter; a group node adds a prefix match on
            ' FNodeKey so sub-departments are included.
            If BasicNodeTreeView1.SelectedNode.Parent Is Nothing Then
                Filter = ""
                FilterMsg = ""
            ElseIf Not (BasicNodeTreeView1.SelectedGroupNodeKey = "") Then
                Filter = "t.FNodeKey like '" & BasicNodeTreeView1.SelectedGroupNodeKey & "%'"
                FilterMsg = "部门=" & BasicNodeTreeView1.SelectedNode.Text
            End If
            ' " And " is inserted only when both parts are non-empty.
            Filter = Filter & IIf(Filter <> "" And EasyWhere.WhereString <> "", " And ", "") & EasyWhere.WhereString

            ' Retrieve receives the filter with a leading "And ". With no chosen sort it orders by
            ' t.FCode then b.FCode, matching the default status text.
            EasyGrid1.Retrieve(IIf(Filter <> "", "And " & Filter, ""), IIf(strOrderBy = "", "t.FCode,b.FCode", strOrderBy))

            FilterMsg = FilterMsg & IIf(FilterMsg <> "" And EasyWhere.WhereDepiction <> "", " 并且 ", "") & EasyWhere.WhereDepiction
            stbHelp.Text = FilterMsg
        End If
    End Sub
    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        EasyGrid1.RefreshData()
        ' isnull makes a NULL FCheck count as unchecked.
        If CnnAccount.GetSingleValue("Select isnull(FCheck,0) from gz_projects_pay Where FYear=" & Year & " And FMonth=" & Month & " And FProjID=" & ProjID) = 0 Then
            SetCheckState(False)
        Else
            SetCheckState(True)
        End If
    End Sub

    Private Sub cmdReCalculate_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If MsgBox("确定重新计算工资表中的工资数据？", MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.YesNo, ApplicationTitle) = MsgBoxResult.Yes Then
            stbState.Text = "正在重新计算工资数据..."
            ' The "ReCalculate" tag is set only while ReCalculateScrollRow runs and is cleared
            ' before Update.
            EasyGrid1.Tag = "ReCalculate"
            EasyGrid1.ReCalculateScrollRow()
            EasyGrid1.Tag = ""
            EasyGrid1.Update()
            stbState.Text = "就绪"
        End If
    End Sub

    Private Sub cmdChangeAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' The dialog gets the live grid and status labels and works on them directly.
        Dim dlg As New frmChangeAll
        dlg.ProjID = ProjID
        dlg.Grid = EasyGrid1
        dlg.stbState = stbState
        dlg.stbHelp = stbHelp
        dlg.ShowDialog()
        dlg.Dispose()
        dlg = Nothing
    End Sub
    Private Sub cmdGridSet_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        EasyUser.GridSet(EasyGrid1, "PayInput-" & ProjID, True, False, True, True)
    End Sub
    Private Sub cmdGridSet_DropDownClicked(ByVal sender As Object, ByVal e As C1.Win.C1Command.DropDownEventArgs)
        ' Places the menu under the clicked button: button bounds offset by the toolbar and Panel2
        ' positions, then converted to screen coordinates.
        cmdGridSetMenu.ShowContextMenu(Nothing, Me.PointToScreen(New Point(e.CallerLink.Bounds.Left + C1ToolBar1.Left + 2, e.CallerLink.Bounds.Top + Panel2.Top + C1ToolBar1.Height - 5)))
    End Sub
    Private Sub EasyGrid1_RetrieveStart(ByVal sender As Object, ByVal e As Easy.Win.EasyGrid.RetrieveStartEventArgs)
        stbState.Text = "正在刷新工资数据..."
    End Sub
    Private Sub EasyGrid1_RetrieveEnd(ByVal sender As Object, ByVal e As System.EventArgs)
        stbCount.Text = "人数:" & EasyGrid1.Rows.Count
        stbState.Text = "就绪"
    End Sub
    Private Sub cmdCheck_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        ' Without the cmdCheck right for this project the check stops before any database work.
        If Not EasyUser.CheckEnabledBillCommand("Sys-PayProject-" & ProjID, "cmdCheck", False, Nothing, 0) Then
            MsgBox("对不起，您没有当前工资数据的审核权限！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        Dim bResult As Boolean
        If cmdOAExamine.Visible Then
            ' When OA examination is visible, OA submission replaces the confirmation. The key is
            ' Year and Month concatenated with no separator or padding.
            bResult = Easy.Win.OA.EasyOA.OASubmit("Sys-PayProject-" & ProjID, Year & Month)
        Else
            bResult = MsgBox("确定审核当前工资数据表？", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, ApplicationTitle) = MsgBoxResult.Yes
        End If
        If bResult Then
            Try
                ' Balances are carried forward only when the grid has a gz_less column; otherwise
                ' only the check flag is written.
                If EasyGrid1.Cols.IndexOf("gz_less", False) >= 0 Then
                    ' The earliest unchecked earlier month blocks the check. This exit happens
                    ' before any transaction starts.
                    Dim dtrSource As DataRow = CnnAccount.GetSingleRow("Select top 1 FYear,FMonth from gz_projects_pay Where FProjID=" & ProjID & " And isnull(FCheck,0)=0 And (FYear<" & Year & " or FYear=" & Year & " And FMonth<" & Month & ") Order by FYear,FMonth")
                    If Not dtrSource Is Nothing Then
                        MsgBox(dtrSource("FYear") & "年" & dtrSource("FMonth") & "月份的工资还没有审核，请先将其审核！", MsgBoxStyle.Exclamation, ApplicationTitle)
                        Exit Sub
                    End If

                    Dim nextYear, nextMonth As Short
                    ' Earliest later month of the project; nextYear and nextMonth stay 0 when
                    ' there is none.
                    dtrSource = CnnAccount.GetSingleRow("Select top 1 FYear,FMonth from gz_projects_pay Where FProjID=" & ProjID & " And (FYear>" & Year & " or FYear=" & Year & " And FMonth>" & Month & ") Order by FYear,FMonth")
                    If Not dtrSource Is Nothing Then
                        nextYear = dtrSource("FYear")
                        nextMonth = dtrSource("FMonth")
                    End If

                    ' Current-month balances are read before the transaction opens.
                    Dim DT As DataTable = CnnAccount.GetDataTable("Select FEmpID,isnull(gz_Less,0) as gz_Less from gz_pay Where FYear=" & Year & " And FMonth=" & Month & " And FProjID=" & ProjID)
                    CnnAccount.BeginTrans()
                    For Each RR As DataRow In DT.Rows
                        ' The right-hand sides use pre-update values. With ShouldPay 1000, old
                        ' Init 50, FactPay 900 and carried Less 30, the row becomes Init 30,
                        ' ShouldPay 980 and Less 80.
                        CnnAccount.Execute("Update gz_pay_standard set gz_Init=" & RR("gz_Less") & ",gz_Less=isnull(gz_ShouldPay,0)-isnull(gz_Init,0)+(" & RR("gz_Less") & ")-isnull(gz_FactPay,0),gz_ShouldPay=isnull(gz_ShouldPay,0)-isnull(gz_Init,0)+(" & RR("gz_Less") & ") Where FProjID=" & ProjID & " And FEmpID=" & RR("FEmpID"))
                        ' nextMonth stays 0 when no later month exists, so only the standard table
                        ' receives the carried balance.
                        If nextMonth > 0 Then
                            CnnAccount.Execute("Update gz_pay set gz_Init=" & RR("gz_Less") & ",gz_Less=isnull(gz_ShouldPay,0)-isnull(gz_Init,0)+(" & RR("gz_Less") & ")-isnull(gz_FactPay,0),gz_ShouldPay=isnull(gz_ShouldPay,0)-isnull(gz_Init,0)+(" & RR("gz_Less") & ") Where FYear=" & nextYear & " And FMonth=" & nextMonth & " And FProjID=" & ProjID & " And FEmpID=" & RR("FEmpID"))
                        End If
                    Next RR
                Else
                    CnnAccount.BeginTrans()
                End If
                ' Marks the month as checked inside the same transaction as the carry-forward.
                CnnAccount.Execute("Update gz_projects_pay set FCheck=1 Where FProjID=" & ProjID & " And FYear=" & Year & " And FMonth=" & Month)
                Dim CheckArgs As New EventHandler.CheckPayDataEventArgs
                CheckArgs.Year = Year
                CheckArgs.Month = Month
                CheckArgs.ProjID = ProjID
                ' Subscribers may set Cancel, which rolls everything back and exits with no
                ' message.
                IEventHandler.RaiseEventOnCheckPayData(sender, CheckArgs)
                If Not CheckArgs.Cancel Then
                    CheckArgs = Nothing
                    If CnnAccount.TransBegined Then CnnAccount.CommitTrans()
                Else
                    CheckArgs = Nothing
                    If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                    Exit Sub
                End If
                MsgBox("审核成功！", MsgBoxStyle.Information, ApplicationTitle)
                SetCheckState(True)
            Catch ex As Exception
                ' Any failure in either branch undoes the carry-forward and the check flag
                ' together.
                If CnnAccount.TransBegined Then CnnAccount.RollbackTrans()
                MsgBox("审核失败！原因：" & ex.Message, MsgBoxStyle.Exclamation, ApplicationTitle)
            End Try
        End If
    End Sub
End Class
