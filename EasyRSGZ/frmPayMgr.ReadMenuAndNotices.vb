' Keeps the pay sheet shown in EasyGrid1 in step with employee records, builds the data-read menu,
' and sends per-employee SMS and WeChat notices. ProjID, Year and Month pick the pay sheet, and
' each grid row's FEmpID links it to t_Employee. CreateCommandMenu rebuilds user commands by first
' calling RemoveUDFCommand, which drops every link whose command has a non-empty Category. It then
' inserts fresh links at the position IndexOfmniDataReadCommandMgr finds. Both notice senders
' build text row by row through SetText, which fills bracketed placeholders from the grid, the
' employee row or system variables.
Imports Easy.Win.EasyGrid
Imports Easy.Win.EasyFC

Partial Friend Class frmPayMgr
	Inherits System.Windows.Forms.Form
	
	Private Sub cmdUpdateEmpData_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If MsgBox("确定同步当前表中的来源于员工档案的数据信息？", MsgBoxStyle.Question + MsgBoxStyle.YesNo, "提示") = MsgBoxResult.No Then Exit Sub
        Dim i As Integer
        Dim dr As DataRow
        For i = 0 To EasyGrid1.Rows.Count - 1
            ' Each grid row's bank and card number are re-read from the employee archive by
            ' FEmpID; rows with no matching employee are skipped.
            dr = CnnMain.GetSingleRow("Select isnull(FBank,'') as FBank,isnull(FGZKH,'') as FGZKH from t_Employee Where FID=" & EasyGrid1(i, "FEmpID"))
            If Not dr Is Nothing Then
                ' Writes the archive values into the stored gz_pay row for this project, year,
                ' month and employee, so the table matches the archive and not only the grid.
                CnnMain.Execute("Update gz_pay set FBank='" & SQLEncode(dr("FBank")) & "',FGZKH='" & SQLEncode(dr("FGZKH")) & "' Where FProjID=" & ProjID & " And FYear=" & Year & " And FMonth=" & Month & " And FEmpID=" & EasyGrid1(i, "FEmpID"))
            End If
        Next
        ' The Tag holds "ReCalculate" only while employee values are written into grid cells
        ' below; it is cleared once the grid is updated.
        EasyGrid1.Tag = "ReCalculate"
        Dim dt As DataTable
        ' Only pay columns whose expression begins with 员工资料 are refreshed here; their expression
        ' ends in a bracketed employee column name.
        dt = CnnMain.GetDataTable("Select FColumnName,FColumnExpression from gz_column Where FProjID=" & ProjID & " And left(FColumnExpression,4)='员工资料'")
        Dim strBasicSQL As String
        strBasicSQL = EasyBase.GetBasicSQL(Employee_ItemClassID, True)

        Dim ItemDRow As DataRow
        Dim strColumn As String
        Dim strItemTable As String
        Dim strSrcTable As String
        Dim ItemID As String
        Dim p As Integer
        Dim EmpValue As Object
        For Each ItemDRow In dt.Rows
            ' Takes the text between the last "[" and the final character, e.g. "员工资料[FDept]" has
            ' "[" at 5 and length 11, giving Mid(expr, 6, 5) = "FDept".
            strColumn = Mid(ItemDRow("FColumnExpression"), InStrRev(ItemDRow("FColumnExpression"), "[") + 1, Len(ItemDRow("FColumnExpression")) - InStrRev(ItemDRow("FColumnExpression"), "[") - 1)
            strItemTable = CnnMain.GetSingleValue("Select FExpress from t_ItemPropDesc Where FItemClassID='" & Employee_ItemClassID & "' And FSQLColumnName='" & SQLEncode(strColumn) & "'")
            ItemID = ""
            ' An FExpress containing "sql:" marks a column resolved through the basic employee
            ' SQL. For "sql:abc local:x" p is 1 and p1 is 9, so ItemID becomes the four characters
            ' "abc ".
            p = InStr(LCase(strItemTable), "sql:")
            If p > 0 Then
                Dim p1 As Integer
                p1 = InStr(LCase(strItemTable), "local:")
                ' With no "local:" after "sql:", everything after "sql:" is kept.
                If (p > p1) Or p1 = 0 Then
                    ItemID = Mid(strItemTable, p + 4)
                Else
                    ItemID = Mid(strItemTable, p + 4, p1 - p - 4)
                End If
            End If
            strSrcTable = ""
            If ItemID = "" Then
                ' A lookup table keyed on FID is sought only when no "sql:" part was found.
                strSrcTable = CnnMain.GetSingleValue("Select FSrcTable from t_ItemPropDesc Where FItemClassID='" & Employee_ItemClassID & "' And FSQLColumnName='" & SQLEncode(strColumn) & "' And FSrcTable<>'' And FSrcField='FID'")
            End If
            ' Each row's value comes from one of three queries. A plain column is read from
            ' t_Employee. An ItemID column is read from the basic SQL filtered to this employee. A
            ' source-table column is joined to return the referenced FName.
            For i = 0 To EasyGrid1.Rows.Count - 1
                If strSrcTable = "" Then
                    If ItemID = "" Then
                        EmpValue = IsNull(CnnMain.GetSingleValue("Select " & strColumn & " from t_Employee Where FID=" & EasyGrid1(i, "FEmpID")), "", "", False)
                    Else
                        EmpValue = IsNull(CnnMain.GetSingleValue("Select " & strColumn & " from (" & strBasicSQL & " Where t_Employee.FID=" & EasyGrid1(i, "FEmpID") & ") a"), "", "", False)
                    End If
                Else
                    EmpValue = CnnMain.GetSingleValue("Select IsNull(b.FName,'') from t_Employee a left outer join " & strSrcTable & " b on a." & strColumn & "=b.FID Where a.FID=" & EasyGrid1(i, "FEmpID"))
                End If
                ' The value goes into the grid cell named by FColumnName, not into the database;
                ' EasyGrid1.Update and the refresh that follows handle the grid afterwards.
                EasyGrid1(i, ItemDRow("FColumnName")) = EmpValue
            Next
        Next
        dt.Dispose()
        dt = Nothing
        EasyGrid1.Update()
        EasyGrid1.Tag = ""
        cmdRefresh_Click(cmdRefresh, e)
    End Sub
	
	'删除菜单项
    Private Sub RemoveUDFCommand()
        Dim i As Integer
        ' The For bound is fixed when the loop starts, so removals are handled by the i < Count
        ' guard. Stepping i back re-examines the link that slides into the removed slot.
        For i = 0 To cmdEditMenu.CommandLinks.Count - 1
            If i < cmdEditMenu.CommandLinks.Count AndAlso cmdEditMenu.CommandLinks(i).Command.Category <> "" Then
                C1CommandHolder1.Commands.Remove(cmdEditMenu.CommandLinks(i).Command)
                cmdEditMenu.CommandLinks.RemoveAt(i)
                i = i - 1
            End If
        Next
    End Sub
	
	Private Sub CreateCommandMenu()
        cmdReadData0.Text = EasyUser.ReadPublicValue(ProjID & "-0-CommandText", "读入计件工资数据")
        ' Built-in read commands 0 to 11 default to visible when no public value is stored; each
        ' paired detail-view command follows its read command's visibility.
        cmdReadData0.Visible = EasyUser.ReadPublicValue(ProjID & "-0-Visible", 1) = 1
        cmdShowPiece_Detail.Visible = cmdReadData0.Visible

        cmdReadData1.Text = EasyUser.ReadPublicValue(ProjID & "-1-CommandText", "读入计时工资数据")
        cmdReadData1.Visible = EasyUser.ReadPublicValue(ProjID & "-1-Visible", 1) = 1
        cmdShowTime_Detail.Visible = cmdReadData1.Visible

        cmdReadData2.Text = EasyUser.ReadPublicValue(ProjID & "-2-CommandText", "读入奖励金额数据")
        cmdReadData2.Visible = EasyUser.ReadPublicValue(ProjID & "-2-Visible", 1) = 1
        cmdShow员工奖励明细表.Visible = cmdReadData2.Visible
        cmdReadData3.Text = EasyUser.ReadPublicValue(ProjID & "-3-CommandText", "读入惩处金额数据")
        cmdReadData3.Visible = EasyUser.ReadPublicValue(ProjID & "-3-Visible", 1) = 1
        cmdShow员工惩处明细表.Visible = cmdReadData3.Visible
        cmdReadData4.Text = EasyUser.ReadPublicValue(ProjID & "-4-CommandText", "读入出勤天数")
        cmdReadData4.Visible = EasyUser.ReadPublicValue(ProjID & "-4-Visible", 1) = 1
		cmdReadData5.Text = EasyUser.ReadPublicValue(ProjID & "-5-CommandText", "读入工作日加班数据")
		cmdReadData5.Visible = EasyUser.ReadPublicValue(ProjID & "-5-Visible", 1) = 1
		cmdReadData6.Text = EasyUser.ReadPublicValue(ProjID & "-6-CommandText", "读入休息日加班数据")
		cmdReadData6.Visible = EasyUser.ReadPublicValue(ProjID & "-6-Visible", 1) = 1
		cmdReadData7.Text = EasyUser.ReadPublicValue(ProjID & "-7-CommandText", "读入节假日加班数据")
		cmdReadData7.Visible = EasyUser.ReadPublicValue(ProjID & "-7-Visible", 1) = 1
        cmdReadData8.Text = EasyUser.ReadPublicValue(ProjID & "-8-CommandText", "读入病假天数")
        cmdReadData8.Visible = EasyUser.ReadPublicValue(ProjID & "-8-Visible", 1) = 1
        cmdReadData9.Text = EasyUser.ReadPublicValue(ProjID & "-9-CommandText", "读入事假天数")
        cmdReadData9.Visible = EasyUser.ReadPublicValue(ProjID & "-9-Visible", 1) = 1
        cmdReadData10.Text = EasyUser.ReadPublicValue(ProjID & "-10-CommandText", "读入年休假天数")
        cmdReadData10.Visible = EasyUser.ReadPublicValue(ProjID & "-10-Visible", 1) = 1
        cmdReadData11.Text = EasyUser.ReadPublicValue(ProjID & "-11-CommandText", "读入特殊假天数")
        cmdReadData11.Visible = EasyUser.ReadPublicValue(ProjID & "-11-Visible", 1) = 1
        cmdReadData12.Text = EasyUser.ReadPublicValue(ProjID & "-12-CommandText", "读入其它假天数")
        ' Commands 12 to 16 default to Nothing and show only when the stored value is "1", so they
        ' stay hidden until configured.
        cmdReadData12.Visible = EasyUser.ReadPublicValue(ProjID & "-12-Visible", Nothing) = "1"
        cmdReadData13.Text = EasyUser.ReadPublicValue(ProjID & "-13-CommandText", "读入迟到天数")
        cmdReadData13.Visible = EasyUser.ReadPublicValue(ProjID & "-13-Visible", Nothing) = "1"
        cmdReadData14.Text = EasyUser.ReadPublicValue(ProjID & "-14-CommandText", "读入早退天数")
        cmdReadData14.Visible = EasyUser.ReadPublicValue(ProjID & "-14-Visible", Nothing) = "1"
        cmdReadData15.Text = EasyUser.ReadPublicValue(ProjID & "-15-CommandText", "读入旷工天数")
        cmdReadData15.Visible = EasyUser.ReadPublicValue(ProjID & "-15-Visible", Nothing) = "1"
		cmdReadData16.Text = EasyUser.ReadPublicValue(ProjID & "-16-CommandText", "读入出差天数")
		cmdReadData16.Visible = EasyUser.ReadPublicValue(ProjID & "-16-Visible", Nothing) = "1"
        ' Old user commands must go before the rebuild, or each call would add duplicates.
        RemoveUDFCommand()
        Dim dt As DataTable
        dt = CnnMain.GetDataTable("Select * from gz_readcommand Where FProjID=" & ProjID & " And FVisible=1 order by FIndex")
        Dim dr As DataRow
        Dim cmd As C1.Win.C1Command.C1Command
        Dim cmdl As C1.Win.C1Command.C1CommandLink
        For Each dr In dt.Rows
            cmd = New C1.Win.C1Command.C1Command
            cmd.Name = dr("FCommandName")
            cmd.Text = dr("FCommandText")
            cmd.Enabled = EasyGrid1.AllowEditing
            ' The "User" category is what lets RemoveUDFCommand find and remove these commands on
            ' the next rebuild.
            cmd.Category = "User"
            Me.C1CommandHolder1.Commands.Add(cmd)

            cmdl = New C1.Win.C1Command.C1CommandLink(cmd)
            ' Each link goes in at the manager command's current index, pushing the manager down
            ' one place. The rows, read in FIndex order, therefore sit just above it in that
            ' order.
            Me.cmdEditMenu.CommandLinks.Insert(IndexOfmniDataReadCommandMgr(), cmdl)
        Next
        dt.Dispose()
        dt = Nothing
    End Sub
	
	Private Function IndexOfmniDataReadCommandMgr()
		Dim i As Integer
		' The search starts at index 8, so links before it are never matched.
		For i = 8 To cmdEditMenu.CommandLinks.Count - 1
			If cmdEditMenu.CommandLinks(i).Command Is cmdDataReadCommandMgr Then
				IndexOfmniDataReadCommandMgr = i
				Exit For
			End If
		Next 
	End Function
	
	Private Sub cmdDataReadCommandMgr_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        If EasyUser.CheckIsAdministrator(0, True) Then
            Dim f As New frmGzReadCommandMgr
            f.ProjID = ProjID
            f.Month = Month
            f.ShowDialog()
            f.Dispose()
            f = Nothing
            ' Rebuilds the menu so commands added, hidden or renamed in the dialog take effect at
            ' once.
            CreateCommandMenu()
        End If
    End Sub
	
	Private Sub cmdReadAll_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
		Dim frmRA As frmReadAllData
		frmRA = New frmReadAllData
        frmRA.ProjID = ProjID
        frmRA.Year = Year
        frmRA.Month = Month
		' The grid itself is handed to the dialog, so it can fill this pay sheet directly.
		frmRA.Grid = EasyGrid1
		frmRA.ShowDialog()
		frmRA.Dispose()
		frmRA = Nothing
	End Sub

	Private Sub cmdViewMenu_Popup(ByVal sender As Object, ByVal e As System.EventArgs)
		' Captions are re-read from t_r_main each time the menu opens, so renamed reports show
		' without reopening the form.
		cmdShowPiece_Detail.Text = "查看" & CnnMain.GetSingleValue("Select FReportName from t_r_main Where FReportID='Piece_Detail'")
		cmdShowTime_Detail.Text = "查看" & CnnMain.GetSingleValue("Select FReportName from t_r_main Where FReportID='Time_Detail'")
	End Sub
	
	Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
		Help(Me)
    End Sub
    '发送短信通知
    Private Sub cmdSendSMS_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
		Dim SMSSch As DataRow
        ' A scheme specific to this project's name takes precedence; the generic gz_pay_notify
        ' scheme is the fallback.
        SMSSch = CnnMain.GetSingleRow("Select * from t_SMS_Scheme where FSchemeID='gz_pay_notify_" & SQLEncode(ProjName) & "'")
        If SMSSch Is Nothing Then
            SMSSch = CnnMain.GetSingleRow("Select * from t_SMS_Scheme where FSchemeID='gz_pay_notify'")
        End If
        If Not SMSSch Is Nothing Then
            If MsgBox("确定发送当前工资表内所有员工的通知短信？", vbYesNo + vbQuestion, "提示") = vbNo Then Exit Sub
            Dim i As Integer
            For i = 0 To EasyGrid1.Rows.Count - 1
                ' Both the receiving number and the content are templates, expanded separately for
                ' each grid row.
                Easy.Win.SMSC.SMSC.SendSMS(CnnMain, SetText(SMSSch("FReceiveMobileNo"), i), SetText(SMSSch("FContent"), i), Nothing)
            Next
            MsgBox("短信发送完毕！", vbOKOnly + vbInformation, "提示")
        Else
            MsgBox("请设置短信方案！", vbOKOnly + vbInformation, "提示")
        End If
    End Sub
    '发送微信通知
    Private Sub cmdSendWeiXin_Click(ByVal sender As System.Object, ByVal e As C1.Win.C1Command.ClickEventArgs)
        Dim WeiXinSch As DataRow
        WeiXinSch = CnnMain.GetSingleRow("Select * from t_WeiXin_Scheme where FSchemeID='gz_pay_notify_" & SQLEncode(ProjName) & "'")
        If WeiXinSch Is Nothing Then
            WeiXinSch = CnnMain.GetSingleRow("Select * from t_WeiXin_Scheme where FSchemeID='gz_pay_notify'")
        End If
        If Not WeiXinSch Is Nothing Then
            If MsgBox("确定发送当前工资表内所有员工的通知微信？", vbYesNo + vbQuestion, "提示") = vbNo Then Exit Sub
        
            Dim i As Integer
            Dim SendCount As Integer
            SendCount = 0
            Dim UserID As String
            For i = 0 To EasyGrid1.Rows.Count - 1
                ' Only employees bound to a WeChat user of the scheme's app are messaged; others
                ' are skipped and not counted.
                UserID = CnnMain.GetSingleValue("Select FUserID from t_weixin_qyusers where FAppID='" & SQLEncode(WeiXinSch("FAppID")) & "' And FBoundERPItemID=" & EasyGrid1.Item(i, "FEmpID"))
                If UserID <> "" Then
                    ' The first ten characters of the scheme content are dropped before
                    ' placeholders are filled.
                    Easy.Win.QyWeiXin.WeiXin.SendWeiXinText(CnnMain, WeiXinSch("FAppID"), WeiXinSch("FAgentID"), UserID, SetText(Mid(WeiXinSch("FContent"), 11), i))
                    SendCount = SendCount + 1
                End If
            Next
            MsgBox("成功发送" & SendCount & "人的微信！", vbOKOnly + vbInformation, "提示")
        Else
            MsgBox("请设置微信方案！", vbOKOnly + vbInformation, "提示")
        End If
    End Sub
    '短信设置模块功能使用到-----------------------------------------------------------------
    '设置文本内容
    Private Function SetText(ByVal Text As String, ByVal Row As Integer) As String
        Dim TextField As String
        Dim FieldName As String
        Dim p, p1 As Integer
        Dim EmpDrow As DataRow
        EmpDrow = CnnMain.GetSingleRow("Select * from t_Employee Where FID=" & EasyGrid1.Item(Row, "FEmpID"))
        p = InStr(Text, "[")
        ' Each pass replaces one bracketed name. An "[" with no later "]" ends the loop and leaves
        ' the rest unchanged.
        While p > 0
            p1 = InStr(p + 1, Text, "]")
            If p1 > 0 Then
                ' With runs such as "[[F]", p moves to the last "[" so only the innermost name is
                ' taken.
                While Mid(Text, p + 1, 1) = "["
                    p = p + 1
                End While
                FieldName = Mid(Text, p + 1, p1 - p - 1)
                TextField = "[" & FieldName & "]"
                If Strings.Left(FieldName, 1) = "@" Then
                    ' Names starting with "@" are system variables. Other names are looked up in
                    ' grid columns first, then employee columns. An unmatched or empty name stays
                    ' as written in brackets.
                    TextField = EasyWhere.GetSysVariableValue(FieldName, True)
                ElseIf FieldName <> "" Then
                    If EasyGrid1.Cols.IndexOf(FieldName) >= 0 Then
                        TextField = EasyGrid1.Item(Row, FieldName) & ""
                    ElseIf EmpDrow.Table.Columns.IndexOf(FieldName) >= 0 Then
                        TextField = EmpDrow(FieldName) & ""
                    End If
                End If
                Text = Strings.Left(Text, p - 1) & TextField & Mid(Text, p1 + 1)
            Else
                Exit While
            End If
            ' The search resumes after the inserted text so a value containing "[" is not expanded
            ' again. For "Hi [FName]" with FName "Li", p is 4 and the result "Hi Li" is searched
            ' from position 6.
            p = InStr(p + Len(TextField), Text, "[")
        End While
        SetText = Text
    End Function

    Private Sub cmdOAExamine_Click(sender As Object, e As C1.Win.C1Command.ClickEventArgs)
        ' The OA key joins ProjID with Year and Month concatenated without a separator;
        ' ShowExamineDetail adds a "-" before them.
        Easy.Win.OA.EasyOA.Examine("Sys-PayProject-" & ProjID, Year & Month)
    End Sub

    Private Sub cmdOAExamineDetail_Click(sender As Object, e As C1.Win.C1Command.ClickEventArgs)
        Easy.Win.OA.EasyOA.ShowExamineDetail("Sys-PayProject-" & ProjID & "-" & Year & Month)
    End Sub

End Class
