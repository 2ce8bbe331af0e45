Imports Microsoft.Win32
Imports C1.Win.C1FlexGrid
Imports System.Drawing.Printing
Imports Easy.Win.EasyFC
Partial Friend Class frmPayMgr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds the employees the user picks to this scheme's month. Each gets a gz_pay row copied from
    ''' their pay standard when they have one, otherwise a row with only keys, department and bank
    ''' data. Afterwards every pay column whose expression starts with 员工资料 is filled from the
    ''' employee record, and the grid is refreshed.
    ''' </summary>
    Private Sub cmdAddEmployee_Click(ByVal eventSender As System.Object, ByVal eventArgs As C1.Win.C1Command.ClickEventArgs)
        Dim drEmp As DataRow
        Dim DtEmp As DataTable
        ' Leaves out employees whose FLZDate falls before the start of the period. Month 13 uses
        ' period 12's start date.
        Dim strPeriodCondition As String = " And (t_Employee.FLZDate is null or t_Employee.FLZDate>='" & EasyWhere.GetPeriodStartDate(Year, IIf(Month = 13, 12, Month)) & "')" '不允许添加离职的员工
        ' With @AllowAppendOtherEmp set to 0, only employees who have a pay standard in this
        ' scheme are offered. Otherwise any enabled employee may be picked, and the standard
        ' condition goes in BaseSelect's third argument instead. Both branches leave out employees
        ' already in this month's gz_pay.
        If EasyUser.ReadPublicValue("@AllowAppendOtherEmp", 1) = 0 Then
            DtEmp = EasyBase.BaseSelect("t_Employee", "t_Employee.FDisabled=0 And t_Employee.FID In (Select FEmpID from Gz_pay_Standard Where FProjID=" & ProjID & ") And t_Employee.FID Not In (Select FEmpID from gz_pay Where FProjID=" & ProjID & " And FYear=" & Year & " And FMonth=" & Month & ")" & strPeriodCondition, "", True)
        Else
            DtEmp = EasyBase.BaseSelect("t_Employee", "t_Employee.FDisabled=0 And t_Employee.FID Not In (Select FEmpID from gz_pay Where FProjID=" & ProjID & " And FYear=" & Year & " And FMonth=" & Month & ")" & strPeriodCondition, "t_Employee.FID In (Select FEmpID from Gz_pay_Standard Where FProjID=" & ProjID & ")", True)
        End If
        ' If BaseSelect returns Nothing, nothing is added and the grid is not refreshed.
        If Not (DtEmp Is Nothing) Then
            For Each drEmp In DtEmp.Rows
                Dim drStandard As DataRow
                ' The standard row is joined to t_Employee for the department (FParentID), bank
                ' and card number. When an employee has no standard row, the Else branch builds a
                ' bare row instead.
                drStandard = CnnMain.GetSingleRow("Select e.FParentID as FDeptID,e.FBank,e.FGZKH,a.* from gz_pay_standard a left outer join t_Employee e on a.FEmpID=e.FID Where a.FProjID=" & ProjID & " And a.FEmpID=" & drEmp("FID"))
                If Not (drStandard Is Nothing) Then
                    Dim strSQL As String
                    ' The column list and the values list must stay in the same order. gz_01 to
                    ' gz_80 and the four totals are numeric and are written as their value or
                    ' null. gz_101 to gz_120 are text, quoted through SQLEncode, or null. A
                    ' missing department becomes 0. Adding a pay column means extending both lists
                    ' in the same place.
                    strSQL = "insert into gz_pay(FYear,FMonth,FEmpID,FDeptID,FProjID,FBank,FGZKH,gz_01,gz_02,gz_03,gz_04,gz_05,gz_06,gz_07,gz_08,gz_09,gz_10,gz_11,gz_12,gz_13,gz_14,gz_15,gz_16,gz_17,gz_18,gz_19,gz_20,gz_21,gz_22,gz_23,gz_24,gz_25,gz_26,gz_27,gz_28,gz_29,gz_30,gz_31,gz_32,gz_33,gz_34,gz_35,gz_36,gz_37,gz_38,gz_39,gz_40,gz_41,gz_42,gz_43,gz_44,gz_45,gz_46,gz_47,gz_48,gz_49,gz_50,gz_51,gz_52,gz_53,gz_54,gz_55,gz_56,gz_57,gz_58,gz_59,gz_60,gz_61,gz_62,gz_63,gz_64,gz_65,gz_66,gz_67,gz_68,gz_69,gz_70,gz_71,gz_72,gz_73,gz_74,gz_75,gz_76,gz_77,gz_78,gz_79,gz_80,gz_101,gz_102,gz_103,gz_104,gz_105,gz_106,gz_107,gz_108,gz_109,gz_110,gz_111,gz_112,gz_113,gz_114,gz_115,gz_116,gz_117,gz_118,gz_119,gz_120,gz_Init,gz_Less,gz_ShouldPay,gz_FactPay)" _
                                    & "values(" & Year & "," _
                                    & Month & "," _
                                    & drStandard("FEmpID") & "," _
                                    & IsNull(drStandard("FDeptID"), 0) & "," _
                                    & ProjID & ",'" _
                                    & SQLEncode(IsNull(drStandard("FBank"), "")) & "','" _
                                    & SQLEncode(IsNull(drStandard("FGZKH"), "")) & "'," _
                                    & IsNull(drStandard("gz_01"), "null") & "," _
                                    & IsNull(drStandard("gz_02"), "null") & "," _
                                    & IsNull(drStandard("gz_03"), "null") & "," _
                                    & IsNull(drStandard("gz_04"), "null") & "," _
                                    & IsNull(drStandard("gz_05"), "null") & "," _
                                    & IsNull(drStandard("gz_06"), "null") & "," _
                                    & IsNull(drStandard("gz_07"), "null") & "," _
                                    & IsNull(drStandard("gz_08"), "null") & "," _
                                    & IsNull(drStandard("gz_09"), "null") & "," _
                                    & IsNull(drStandard("gz_10"), "null") & "," _
                                    & IsNull(drStandard("gz_11"), "null") & "," _
                                    & IsNull(drStandard("gz_12"), "null") & "," _
                                    & IsNull(drStandard("gz_13"), "null") & "," _
                                    & IsNull(drStandard("gz_14"), "null") & "," _
                                    & IsNull(drStandard("gz_15"), "null") & "," _
                                    & IsNull(drStandard("gz_16"), "null") & "," _
                                    & IsNull(drStandard("gz_17"), "null") & "," _
                                    & IsNull(drStandard("gz_18"), "null") & "," _
                                    & IsNull(drStandard("gz_19"), "null") & "," _
                                    & IsNull(drStandard("gz_20"), "null") & "," _
                                    & IsNull(drStandard("gz_21"), "null") & "," _
                                    & IsNull(drStandard("gz_22"), "null") & "," _
                                    & IsNull(drStandard("gz_23"), "null") & "," _
                                    & IsNull(drStandard("gz_24"), "null") & "," _
                                    & IsNull(drStandard("gz_25"), "null") & "," _
                                    & IsNull(drStandard("gz_26"), "null") & "," _
                                    & IsNull(drStandard("gz_27"), "null") & "," _
                                    & IsNull(drStandard("gz_28"), "null") & "," _
                                    & IsNull(drStandard("gz_29"), "null") & "," _
                                    & IsNull(drStandard("gz_30"), "null") & "," _
                                    & IsNull(drStandard("gz_31"), "null") & "," _
                                    & IsNull(drStandard("gz_32"), "null") & "," _
                                    & IsNull(drStandard("gz_33"), "null") & "," _
                                    & IsNull(drStandard("gz_34"), "null") & "," _
                                    & IsNull(drStandard("gz_35"), "null") & "," _
                                    & IsNull(drStandard("gz_36"), "null") & "," _
                                    & IsNull(drStandard("gz_37"), "null") & "," _
                                    & IsNull(drStandard("gz_38"), "null") & "," _
                                    & IsNull(drStandard("gz_39"), "null") & "," _
                                    & IsNull(drStandard("gz_40"), "null") & "," _
                                    & IsNull(drStandard("gz_41"), "null") & "," _
                                    & IsNull(drStandard("gz_42"), "null") & "," _
                                    & IsNull(drStandard("gz_43"), "null") & "," _
                                    & IsNull(drStandard("gz_44"), "null") & "," _
                                    & IsNull(drStandard("gz_45"), "null") & "," _
                                    & IsNull(drStandard("gz_46"), "null") & "," _
                                    & IsNull(drStandard("gz_47"), "null") & "," _
                                    & IsNull(drStandard("gz_48"), "null") & "," _
                                    & IsNull(drStandard("gz_49"), "null") & "," _
                                    & IsNull(drStandard("gz_50"), "null") & "," _
                                    & IsNull(drStandard("gz_51"), "null") & "," _
                                    & IsNull(drStandard("gz_52"), "null") & "," _
                                    & IsNull(drStandard("gz_53"), "null") & "," _
                                    & IsNull(drStandard("gz_54"), "null") & "," _
                                    & IsNull(drStandard("gz_55"), "null") & "," _
                                    & IsNull(drStandard("gz_56"), "null") & "," _
                                    & IsNull(drStandard("gz_57"), "null") & "," _
                                    & IsNull(drStandard("gz_58"), "null") & "," _
                                    & IsNull(drStandard("gz_59"), "null") & "," _
                                    & IsNull(drStandard("gz_60"), "null") & "," _
                                    & IsNull(drStandard("gz_61"), "null") & "," _
                                    & IsNull(drStandard("gz_62"), "null") & "," _
                                    & IsNull(drStandard("gz_63"), "null") & "," _
                                    & IsNull(drStandard("gz_64"), "null") & "," _
                                    & IsNull(drStandard("gz_65"), "null") & "," _
                                    & IsNull(drStandard("gz_66"), "null") & "," _
                                    & IsNull(drStandard("gz_67"), "null") & "," _
                                    & IsNull(drStandard("gz_68"), "null") & "," _
                                    & IsNull(drStandard("gz_69"), "null") & "," _
                                    & IsNull(drStandard("gz_70"), "null") & "," _
                                    & IsNull(drStandard("gz_71"), "null") & "," _
                                    & IsNull(drStandard("gz_72"), "null") & "," _
                                    & IsNull(drStandard("gz_73"), "null") & "," _
                                    & IsNull(drStandard("gz_74"), "null") & "," _
                                    & IsNull(drStandard("gz_75"), "null") & "," _
                                    & IsNull(drStandard("gz_76"), "null") & "," _
                                    & IsNull(drStandard("gz_77"), "null") & "," _
                                    & IsNull(drStandard("gz_78"), "null") & "," _
                                    & IsNull(drStandard("gz_79"), "null") & "," _
                                    & IsNull(drStandard("gz_80"), "null") & "," _
                                    & IIf(IsDBNull(drStandard("gz_101")), "null", "'" & SQLEncode(IsNull(drStandard("gz_101"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_102")), "null", "'" & SQLEncode(IsNull(drStandard("gz_102"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_103")), "null", "'" & SQLEncode(IsNull(drStandard("gz_103"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_104")), "null", "'" & SQLEncode(IsNull(drStandard("gz_104"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_105")), "null", "'" & SQLEncode(IsNull(drStandard("gz_105"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_106")), "null", "'" & SQLEncode(IsNull(drStandard("gz_106"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_107")), "null", "'" & SQLEncode(IsNull(drStandard("gz_107"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_108")), "null", "'" & SQLEncode(IsNull(drStandard("gz_108"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_109")), "null", "'" & SQLEncode(IsNull(drStandard("gz_109"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_110")), "null", "'" & SQLEncode(IsNull(drStandard("gz_110"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_111")), "null", "'" & SQLEncode(IsNull(drStandard("gz_111"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_112")), "null", "'" & SQLEncode(IsNull(drStandard("gz_112"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_113")), "null", "'" & SQLEncode(IsNull(drStandard("gz_113"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_114")), "null", "'" & SQLEncode(IsNull(drStandard("gz_114"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_115")), "null", "'" & SQLEncode(IsNull(drStandard("gz_115"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_116")), "null", "'" & SQLEncode(IsNull(drStandard("gz_116"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_117")), "null", "'" & SQLEncode(IsNull(drStandard("gz_117"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_118")), "null", "'" & SQLEncode(IsNull(drStandard("gz_118"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_119")), "null", "'" & SQLEncode(IsNull(drStandard("gz_119"), "")) & "'") & "," _
                                    & IIf(IsDBNull(drStandard("gz_120")), "null", "'" & SQLEncode(IsNull(drStandard("gz_120"), "")) & "'") & "," _
                                    & IsNull(drStandard("gz_Init"), "null") & "," _
                                    & IsNull(drStandard("gz_Less"), "null") & "," _
                                    & IsNull(drStandard("gz_ShouldPay"), "null") & "," _
                                    & IsNull(drStandard("gz_FactPay"), "null") & ")"
                    CnnMain.Execute(strSQL)
                    ' The single row came from its own table; disposing that table releases it
                    ' before the next employee.
                    drStandard.Table.Dispose()
                Else
                    ' Without a standard, the pay items keep the table defaults. The department is
                    ' read from t_Employee.FParentID, and the bank and card come from the picked
                    ' row.
                    CnnAccount.Execute("Insert Into gz_pay(FProjID,FYear,FMonth,FEmpID,FDeptID,FBank,FGZKH)Values(" & ProjID & "," & Year & "," & Month & "," & drEmp("FID") & "," & CnnAccount.GetSingleValue("Select FParentID from t_Employee Where FID=" & drEmp("FID")) & ",'" & SQLEncode(IsNull(drEmp("FBank"), "")) & "','" & SQLEncode(IsNull(drEmp("FGZKH"), "")) & "')")
                End If

                '现在处理员工资料部分
                Dim TbCol As DataTable
                ' This runs for every added employee whichever branch inserted the row, so 员工资料
                ' columns always reflect the employee record at the time of adding.
                TbCol = CnnMain.GetDataTable("Select FColumnName,FColumnExpression,FDataType from gz_column Where FProjID=" & ProjID & " And left(FColumnExpression,4)='员工资料'")
                Dim strEmpBase As String
                ' The employee's basic SQL. Properties whose FExpress holds "sql:" can only be
                ' read through it, not from t_Employee directly.
                strEmpBase = EasyBase.GetBasicSQL(ModMain.Employee_ItemClassID, True)
                Dim drCol As DataRow
                For Each drCol In TbCol.Rows
                    Dim DestCol, DestColumn As String
                    Dim p As Integer
                    ' Takes the text between the last "[" and the final character. For
                    ' "员工资料[FSex]" (length 10, "[" at 5), Mid(s, 6, 4) gives "FSex".
                    DestCol = Mid(drCol("FColumnExpression"), InStrRev(drCol("FColumnExpression"), "[") + 1, Len(drCol("FColumnExpression")) - InStrRev(drCol("FColumnExpression"), "[") - 1)
                    DestColumn = CnnMain.GetSingleValue("Select FExpress from t_ItemPropDesc Where FItemClassID='" & ModMain.Employee_ItemClassID & "' And FSQLColumnName='" & DestCol & "'")
                    Dim ItemID As String
                    ItemID = ""
                    ' The search is not case sensitive. The part after "sql:" is kept up to a
                    ' later "local:". For "sql:XYZlocal:Q", p is 1 and i is 8, giving Mid(s, 5, 3)
                    ' = "XYZ". If "local:" is absent or comes first, everything after "sql:" is
                    ' kept.
                    p = InStr(LCase(DestColumn), "sql:")
                    If p > 0 Then
                        Dim i As Integer
                        i = InStr(LCase(DestColumn), "local:")

                        If p > i Or i = 0 Then
                            ItemID = Mid(DestColumn, p + 4)
                        Else
                            ItemID = Mid(DestColumn, p + 4, i - p - 4)
                        End If
                    End If
                    Dim SrcTable As String = ""
                    If ItemID = "" Then
                        ' Without an sql: expression, a property whose FSrcField is FID stores an
                        ' ID into FSrcTable, so the name has to be looked up there.
                        SrcTable = CnnMain.GetSingleValue("Select FSrcTable from t_ItemPropDesc Where FItemClassID='" & ModMain.Employee_ItemClassID & "' And FSQLColumnName='" & DestCol & "' And FSrcTable<>'' And FSrcField='FID'")
                    End If
                    Dim Str_EmpValue As String
                    If SrcTable = "" Then
                        If ItemID = "" Then
                            ' A plain property is read straight from t_Employee, and null becomes
                            ' "".
                            Str_EmpValue = IsNull(CnnMain.GetSingleValue("Select " & DestCol & " from t_Employee Where FID=" & drEmp("FID")), "")
                        Else
                            ' An sql: property is read as a column of the basic SQL, limited to
                            ' this employee.
                            Str_EmpValue = IsNull(CnnMain.GetSingleValue("Select " & DestCol & " from (" & strEmpBase & " Where t_Employee.FID=" & drEmp("FID") & ") a"), "")
                        End If
                    Else
                        ' A lookup property yields the referenced row's FName, or "" when nothing
                        ' matches.
                        Str_EmpValue = CnnMain.GetSingleValue("Select IsNull(b.FName,'') from t_Employee a left outer join " & SrcTable & " b on a." & DestCol & "=b.FID Where a.FID=" & drEmp("FID"))
                    End If
                    ' String columns are written quoted through SQLEncode. Other columns get Val
                    ' of the text, so "3" becomes 3 and "" becomes 0.
                    If drCol("FDataType") = Easy.Win.EasyGrid.Column.FieldTypeEnum.String Then
                        CnnMain.Execute("Update gz_pay set " & drCol("FColumnName") & "='" & SQLEncode(Str_EmpValue) & "' Where FProjID=" & ProjID & " And FYear=" & Year & " And FMonth=" & Month & " And FEmpID=" & drEmp("FID"))
                    Else
                        CnnMain.Execute("Update gz_pay set " & drCol("FColumnName") & "=" & Val(Str_EmpValue) & " Where FProjID=" & ProjID & " And FYear=" & Year & " And FMonth=" & Month & " And FEmpID=" & drEmp("FID"))
                    End If
                Next
                ' The column list is read again for each employee and released after use.
                TbCol.Dispose()
                TbCol = Nothing
            Next
            DtEmp.Dispose()
            DtEmp = Nothing
            ' Reloads the grid so the new rows and their filled 员工资料 values appear.
            EasyGrid1.RefreshData()
        End If

    End Sub

End Class
