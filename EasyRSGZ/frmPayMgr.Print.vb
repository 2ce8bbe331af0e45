' Prints or previews the pay grid in a report format the user picks, keyed to the current project,
' year and month. Print asks for a format name and branches on it. "工资条" and "工资表" temporarily
' reshape EasyGrid1 with an extra signature column and restore it afterwards. The tax report and
' "折行工资条" fill a separate custom print DataWindow. Names starting with "paybill" fill a bill
' template one grid row at a time through SetPayBillPrintData. PrintEvent holds the print engine's
' event handler only for the duration of one Print call.
Partial Friend Class frmPayMgr
	Inherits System.Windows.Forms.Form

    Friend WithEvents cmdPrint As C1.Win.C1Command.C1Command
    Friend WithEvents Label1 As System.Windows.Forms.Label

    ''' <summary>
    ''' Assigned at the start of Print and cleared at its end, so this form's WithEvents handlers
    ''' for the print engine are connected only while a print runs.
    ''' </summary>
    Private WithEvents PrintEvent As Easy.Win.EasyPrint.EventHandler

	Private Sub Print(ByVal Preview As Boolean)
		' Permission is checked per project, so the same user may print one pay project but not
		' another.
		If ModMain.EasyUser.CheckEnabledBillCommand("Sys-PayProject-" & CStr(ProjID), "cmdPrint") = False Then Exit Sub
        Dim FM As String = ModMain.EasyPrint.PrintFormatSel(Easy.Win.EasyPrint.PrintTemplateClassEnum.HR_档案变动, ModMain.Employee_ItemClassID, Nothing, "EasyRSGZ-PrintTemplateListStyle", True)
        ' An empty format name ends the call before anything is changed or printed.
        If FM = "" Then Exit Sub

        PrintEvent = ModMain.EasyPrint.EventHandler
        Select Case FM
            Case "工资条"
                With EasyGrid1
                    .Redraw = False
                    .Cols("FYear").Visible = True
                    .Cols("FMonth").Visible = True

                    ' Builds one "|"-separated caption segment per fixed header row. With
                    ' Rows.Fixed = 2 the loop runs once and gives "签字|签字"; with one fixed row the
                    ' loop does not run and the caption is "签字".
                    Dim colString As String = "签字"
                    For i As Integer = 1 To .FlexGrid.Rows.Fixed - 1
                        colString &= "|" & "签字"
                    Next
                    Dim C As Easy.Win.EasyGrid.Column = .Cols.Add
                    C.Caption = colString
                    .ShowFooter = False
                End With
                ' SingleRowPrint is switched on only around this payslip print and switched off
                ' again right after it, so other formats use the engine's normal mode.
                ModMain.EasyPrint.SingleRowPrint = True
                If Preview Then
                    ' The scope line shows stbHelp's text, or "全部" when it is empty.
                    ModMain.EasyPrint.Preview("gzt-" & CStr(ProjID), EasyGrid1, CStr(Year) & "年" & CStr(Month) & "月份" & ProjName, "范围：" & IIf(stbHelp.Text = "", "全部", stbHelp.Text), Nothing, Nothing, Nothing, Nothing, Nothing)
                Else
                    ModMain.EasyPrint.Print("gzt-" & CStr(ProjID), EasyGrid1, CStr(Year) & "年" & CStr(Month) & "月份" & ProjName, "范围：" & IIf(stbHelp.Text = "", "全部", stbHelp.Text))
                End If
                ModMain.EasyPrint.SingleRowPrint = False
                With EasyGrid1
                    .Cols("FYear").Visible = False
                    .Cols("FMonth").Visible = False
                    ' Relies on Cols.Add having appended the signature column as the last one, so
                    ' removing index Count - 1 undoes exactly that addition.
                    .Cols.Remove(.Cols.Count - 1)
                    .ShowFooter = True
                    .Redraw = True
                End With
            Case "工资表"
                With EasyGrid1
                    .Redraw = False
                    Dim colString As String = "签字"
                    For i As Integer = 1 To .FlexGrid.Rows.Fixed - 1
                        colString &= "|" & "签字"
                    Next
                    Dim C As Easy.Win.EasyGrid.Column = .Cols.Add
                    C.Caption = colString
                End With
                If Preview Then
                    ModMain.EasyPrint.Preview("gzb-" & CStr(ProjID), EasyGrid1, CStr(Year) & "年" & CStr(Month) & "月份" & ProjName, "范围：" & IIf(stbHelp.Text = "", "全部", stbHelp.Text), Nothing, Nothing, Nothing, Nothing, Nothing)
                Else
                    ModMain.EasyPrint.Print("gzb-" & CStr(ProjID), EasyGrid1, CStr(Year) & "年" & CStr(Month) & "月份" & ProjName, "范围：" & IIf(stbHelp.Text = "", "全部", stbHelp.Text))
                End If
                With EasyGrid1
                    .Cols.Remove(.Cols.Count - 1)
                    .Redraw = True
                End With
            Case "扣缴个人所得税报告表"
                Dim Splash As New frmSplash
                Splash.Label1.Text = "正在生成打印数据..."
                Splash.Show()
                Splash.Refresh()
                Dim DW As Easy.Win.EasyBill.DataWindow = ModMain.EasyBill.GetCustomPrintDataWindow("扣缴个人所得税报告表")
                With DW.Grid
                    ' Each tax column is bound to a grid field whose name is stored per project in
                    ' t_r_syspara; columns 4, 5 and 9 take these configured field names.
                    Dim SY1 As String = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税绑定字段-" & CStr(ProjID) & "-不计入工薪收入的补贴、津贴'")
                    .Cols(4).FieldName = SY1
                    Dim SY2 As String = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税绑定字段-" & CStr(ProjID) & "-减费用额'")
                    .Cols(5).FieldName = SY2
                    Dim SY3 As String = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税绑定字段-" & CStr(ProjID) & "-扣缴所得税'")
                    .Cols(9).FieldName = SY3
                    Dim SourceFilter As String
                    ' Rows are limited to those with a positive withheld-tax value, but only when
                    ' that field is configured.
                    If SY3 <> "" Then SourceFilter = "gz_pay." & SY3 & ">0"

                    .SourceString = Me.EasyGrid1.SourceString
                    ' Joins the form's Filter and the tax condition. For example, Filter "x=1" and
                    ' field "F9" give "x=1 And gz_pay.F9>0". If either part is empty, the other is
                    ' used alone, and an empty result means no extra condition.
                    SourceFilter = Filter & IIf(Filter <> "" And SourceFilter <> "", " And ", "") & SourceFilter
                    Dim SY1UDF As String = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税绑定字段-" & CStr(ProjID) & "-不计入工薪收入的补贴、津贴UDF'")
                    Dim SY2UDF As String = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税绑定字段-" & CStr(ProjID) & "-减费用额UDF'")
                    Dim SY3UDF As String = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税绑定字段-" & CStr(ProjID) & "-扣缴所得税UDF'")
                    ' Columns 6 to 8 take their formulas from per-project settings rather than
                    ' bound fields, so they are recomputed by ReCalculate after the data is
                    ' loaded.
                    .Cols(6).Expression = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税公式-" & CStr(ProjID) & "-应纳税所得额公式'")
                    .Cols(7).Expression = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税公式-" & CStr(ProjID) & "-税率公式'")
                    .Cols(8).Expression = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税公式-" & CStr(ProjID) & "-速扣公式'")

                    .Cols(11).FieldName = ModMain.CnnMain.GetSingleValue("Select FValue from t_r_syspara Where FKey='个税公式-" & CStr(ProjID) & "-参与计算项目'")
                    ' Single quotes in the field name are doubled so it can sit inside the SQL
                    ' literal when looking up the column's description.
                    .Cols(11).Name = ModMain.CnnAccount.GetSingleValue("Select FColumnDesc from gz_column Where FProjID=" & CStr(ProjID) & " And FColumnName='" & Replace(.Cols(11).FieldName, "'", "''") & "'")

                    ' The filter is passed with a leading "And ". When strOrderBy is empty, rows
                    ' are sorted by "t.FCode,b.FCode".
                    .Retrieve(IIf(SourceFilter <> "", "And " & SourceFilter, ""), IIf(strOrderBy = "", "t.FCode,b.FCode", strOrderBy))
                    For i As Integer = 0 To .Rows.Count - 1
                        .Item(i, "FProjName", , False) = "工资"
                        .Item(i, "FMonth", , False) = CStr(Month) & "月份"
                        ' When a fixed value is configured for a tax column, it overwrites that
                        ' column in every row, replacing the bound field's data.
                        If SY1UDF <> "" Then .Item(i, 4, , True) = SY1UDF
                        If SY2UDF <> "" Then .Item(i, 5, , True) = SY2UDF
                        If SY3UDF <> "" Then .Item(i, 9, , True) = SY3UDF
                    Next
                    ' Runs after every row is filled, so the formula columns see the overwritten
                    ' values.
                    .ReCalculate()
                End With
                Splash.Dispose()
                Splash = Nothing

                If Preview Then
                    ModMain.EasyPrint.Preview(Easy.Win.EasyPrint.PrintTemplateClassEnum.HR_档案变动, "", "扣缴个人所得税报告表", "", DW)
                Else
                    ModMain.EasyPrint.Print(Easy.Win.EasyPrint.PrintTemplateClassEnum.HR_档案变动, "", "扣缴个人所得税报告表", "", DW, True)
                End If
                DW.Dispose()
                DW = Nothing
            Case "折行工资条"
                Dim Splash As New frmSplash
                Splash.Label1.Text = "正在生成打印数据..."
                Splash.Show()
                Splash.Refresh()
                Dim DW As Easy.Win.EasyBill.DataWindow = ModMain.EasyBill.GetCustomPrintDataWindow("折行工资条")
                SetBreakGztGrid(DW.Grid)
                Splash.Dispose()
                Splash = Nothing

                ModMain.EasyPrint.SingleRowPrint = True
                If Preview Then
                    ModMain.EasyPrint.Preview("zhgzt-" & CStr(ProjID), DW.Grid, CStr(Year) & "年" & CStr(Month) & "月份" & ProjName, "范围：" & IIf(stbHelp.Text = "", "全部", stbHelp.Text), Nothing, Nothing, Nothing, Nothing, Nothing)
                Else
                    ModMain.EasyPrint.Print("zhgzt-" & CStr(ProjID), DW.Grid, CStr(Year) & "年" & CStr(Month) & "月份" & ProjName, "范围：" & IIf(stbHelp.Text = "", "全部", stbHelp.Text))
                End If
                ModMain.EasyPrint.SingleRowPrint = False
                ' SingleRows is put back to 1 after this format, together with switching
                ' SingleRowPrint off.
                ModMain.EasyPrint.SingleRows = 1
                DW.Dispose()
                DW = Nothing
            Case Else
                ' Matches on the first seven characters, ignoring case, so "PayBill-A" is caught
                ' here. Any other unknown format name falls through and prints nothing.
                Select Case Strings.Left(FM, 7).ToLower
                    Case "paybill"
                        If EasyGrid1.Rows.Count > 0 Then
                            If Preview Then
                                Dim MSG As New frmSplash
                                MSG.Label1.Text = "正在生成打印数据..."
                                MSG.Show()
                                MSG.Refresh()
                                Dim DW As Easy.Win.EasyBill.DataWindow = ModMain.EasyBill.GetCustomPrintDataWindow(FM)
                                ' Preview shows only the grid's current row.
                                SetPayBillPrintData(DW, EasyGrid1.Row)
                                ModMain.EasyBill.SetFormatPrintData(DW)
                                ModMain.EasyPrint.Preview("paybill-" & CStr(ProjID), DW, "工资单-" & EasyGrid1.Item(, "FEmpName"))
                                DW.Dispose()
                                DW = Nothing
                                MSG.Close()
                                MSG.Dispose()
                                MSG = Nothing
                            Else
                                Dim BatchDlg As New frmBatchPrint
                                BatchDlg.Grid = EasyGrid1
                                If BatchDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                                    Dim MSG As New frmSplash
                                    MSG.Label1.Text = "正在生成打印数据..."
                                    MSG.Show()
                                    MSG.Refresh()
                                    Dim DW As Easy.Win.EasyBill.DataWindow = ModMain.EasyBill.GetCustomPrintDataWindow(FM)
                                    Dim Preview2 As Boolean = True
                                    ' The dialog's numbers are 1-based, so a range of 3 to 5
                                    ' prints grid rows 2, 3 and 4, reusing one DataWindow refilled
                                    ' for each row.
                                    For i As Integer = BatchDlg.NumericUpDown1.Value - 1 To BatchDlg.NumericUpDown2.Value - 1
                                        SetPayBillPrintData(DW, i)
                                        ModMain.EasyBill.SetFormatPrintData(DW)
                                        ' The last argument is True only for the first bill of the
                                        ' batch and False for every bill after it.
                                        ModMain.EasyPrint.Print("paybill-" & CStr(ProjID), DW, "工资单-" & EasyGrid1.Item(i, "FEmpName"), Preview2)
                                        Preview2 = False
                                    Next
                                    DW.Dispose()
                                    DW = Nothing
                                    MSG.Close()
                                    MSG.Dispose()
                                    MSG = Nothing
                                End If
                                BatchDlg.Dispose()
                            End If
                        Else
                            MsgBox("没有可打印的数据！", MsgBoxStyle.Information, "提示")
                        End If
                End Select
        End Select
        PrintEvent = Nothing
    End Sub

	''' <summary>
	''' Copies values from one grid row into the template's text, check and radio controls, matching
	''' each control's DB_FieldName against EasyGrid1's column names. Controls with no field name,
	''' or with a field not found in the grid, keep whatever value they already had. Across a batch,
	''' they therefore carry the earlier value forward. TBC is typed Object, so its DB_FieldName and
	''' Value members are resolved late-bound at run time.
	''' </summary>
	Private Sub SetPayBillPrintData(ByVal dw As Easy.Win.EasyBill.DataWindow, ByVal Row As Integer)
		Dim TBC As Object
		For Each TBC In dw.ControlsList
			If (TypeOf TBC Is Easy.Win.Input.EasyTextBox) Or (TypeOf TBC Is Easy.Win.Input.EasyCheckBox) Or (TypeOf TBC Is Easy.Win.Input.EasyRadioButton) Then
				If TBC.DB_FieldName <> "" Then
					' A result below zero means no grid column has this field name, and the
					' control is skipped.
					Dim Col As Integer = EasyGrid1.Cols.IndexOf(TBC.DB_FieldName, False)
					If Col >= 0 Then
						TBC.Value = EasyGrid1.Item(Row, Col)
					End If
				End If
			End If
		Next
	End Sub
End Class
