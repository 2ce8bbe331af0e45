' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.EasyWhere -- the where-dialog, system
' variables (rows "@name" of t_r_syspara, e.g. @periodday, the month-end cut-off day), accounting periods and
' report parameters.
Namespace Easy.Win.EasyWhere

    Public Enum QueryTypeEnum
        自定义查询 = 0
        ' (frmPayMgr keeps the fields of this query type as rows FQueryType=2 of t_r_sql_query_field.)
        表间查询 = 2
    End Enum

    Public Enum ParameterTypeEnum
        FixValue = 0
        PeriodSingleDate = 1
    End Enum

    Public Class Parameter
        Public Name As String
        Public InputValue As Object
        Public Value As Object
        Public Descript As Object
    End Class

    Public Class ParameterCollection
        Inherits System.Collections.ObjectModel.KeyedCollection(Of String, Parameter)
        Public Sub New()
            MyBase.New(StringComparer.OrdinalIgnoreCase)
        End Sub
        Protected Overrides Function GetKeyForItem(ByVal item As Parameter) As String
            Return item.Name
        End Function
        Friend Sub AddName(ByVal Name As String)
            If Not Contains(Name) Then Add(New Parameter With {.Name = Name})
        End Sub
    End Class

    Public Class EasyWhere
        Public Connection As Easy.Win.EasyDBConnection
        Public UserID As Integer
        Public WhereString As String = ""
        Public WhereDepiction As String = ""
        Public OrderByString As String = ""
        Public OrderByDepiction As String = ""
        Private m_Event As New EventHandler
        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return m_Event
            End Get
        End Property

        ' The where-dialog over the query's fields (t_r_sql_query_field rows FQueryID=ReportID, FQueryType=QueryType, in
        ' FIndex order): a comparison and a value for each field with FFilter set, an order (升序/降序) for any field,
        ' and a free condition. On 确定, WhereString/WhereDepiction are the conditions joined by "And"/"并且",
        ' OrderByString/OrderByDepiction the order, and the order is saved in the rows' FSort (1 ascending,
        ' 2 descending, 3 none) for GetOrderBy to read back. True when confirmed.
        Public Function GetWhere(ByVal ReportID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal a As Object = Nothing, Optional ByVal b As Boolean = False, Optional ByVal c As Object = Nothing) As Boolean
            Dim Fields As DataTable = Connection.GetDataTable("Select FIndex,FTableAlias,FFieldName,FDataType,FCaption,FFilter,FSort from t_r_sql_query_field Where FQueryID=@p1 And FQueryType=@p2 Order by FIndex", ReportID, CInt(QueryType))
            Dim f As New FieldsForm("查询条件")
            f.Name = "frmWhere"
            Dim Grid As New DataGridView With {.Name = "grdFields", .Location = New Point(12, 12), .Size = New Size(560, 220), .AllowUserToAddRows = False, .AllowUserToDeleteRows = False, .RowHeadersVisible = False}
            Grid.Columns.Add(New DataGridViewTextBoxColumn With {.Name = "FCaption", .HeaderText = "字段", .ReadOnly = True, .Width = 150})
            Dim Op As New DataGridViewComboBoxColumn With {.Name = "FCompare", .HeaderText = "比较", .Width = 90}
            Op.Items.AddRange("", "=", "<>", ">", ">=", "<", "<=", "包含")
            Grid.Columns.Add(Op)
            Grid.Columns.Add(New DataGridViewTextBoxColumn With {.Name = "FValue", .HeaderText = "值", .Width = 180})
            Dim Sort As New DataGridViewComboBoxColumn With {.Name = "FOrder", .HeaderText = "排序", .Width = 90}
            Sort.Items.AddRange("", "升序", "降序")
            Grid.Columns.Add(Sort)
            For Each r As DataRow In Fields.Rows
                Dim i As Integer = Grid.Rows.Add(Easy.Win.EasyFC.IsNull(r("FCaption"), r("FFieldName")), "", "", If(Val(Easy.Win.EasyFC.IsNull(r("FSort"), 0)) = 1, "升序", If(Val(Easy.Win.EasyFC.IsNull(r("FSort"), 0)) = 2, "降序", "")))
                If Val(Easy.Win.EasyFC.IsNull(r("FFilter"), 0)) = 0 Then Grid.Rows(i).Cells("FCompare").ReadOnly = True : Grid.Rows(i).Cells("FValue").ReadOnly = True
            Next
            f.AddField("txtWhere", "其他条件:", "")
            ' The fields' grid above the form's own field and buttons.
            Dim Height As Integer = f.ClientSize.Height
            For Each Ctl As Control In f.Controls
                Ctl.Top += Grid.Bottom + 8
            Next
            f.Controls.Add(Grid)
            f.ClientSize = New Size(584, Height + Grid.Bottom + 8)
            f.Controls("btnOK").Left = 400 : f.Controls("btnCancel").Left = 490
            If f.ShowDialog() <> DialogResult.OK Then
                f.Dispose()
                Return False
            End If
            Grid.EndEdit()
            Dim Wheres As New List(Of String), WhereDescs As New List(Of String), Orders As New List(Of String), OrderDescs As New List(Of String)
            For i As Integer = 0 To Fields.Rows.Count - 1
                Dim r As DataRow = Fields.Rows(i)
                Dim Field As String = If(CStr(Easy.Win.EasyFC.IsNull(r("FTableAlias"), "")) = "", "", r("FTableAlias") & ".") & r("FFieldName")
                Dim Caption As String = CStr(Grid.Rows(i).Cells("FCaption").Value)
                Dim Compare As String = CStr(Easy.Win.EasyFC.IsNull(Grid.Rows(i).Cells("FCompare").Value, ""))
                Dim Value As String = CStr(Easy.Win.EasyFC.IsNull(Grid.Rows(i).Cells("FValue").Value, ""))
                If Compare <> "" AndAlso Value <> "" Then
                    If Compare = "包含" Then
                        Wheres.Add(Field & " like " & SqlText.Q("%" & Value & "%"))
                    ElseIf Val(Easy.Win.EasyFC.IsNull(r("FDataType"), 1)) = 1 Then
                        Wheres.Add(Field & Compare & SqlText.Q(Value))
                    Else
                        Wheres.Add(Field & Compare & Val(Value).ToString(System.Globalization.CultureInfo.InvariantCulture))
                    End If
                    WhereDescs.Add(Caption & Compare & Value)
                End If
                Dim Order As String = CStr(Easy.Win.EasyFC.IsNull(Grid.Rows(i).Cells("FOrder").Value, ""))
                If Order <> "" Then
                    Orders.Add(Field & If(Order = "降序", " desc", ""))
                    OrderDescs.Add(Caption & If(Order = "降序", "(降序)", ""))
                End If
                Dim NewSort As Integer = If(Order = "升序", 1, If(Order = "降序", 2, 3))
                If NewSort <> Val(Easy.Win.EasyFC.IsNull(r("FSort"), 0)) AndAlso Not (NewSort = 3 AndAlso Val(Easy.Win.EasyFC.IsNull(r("FSort"), 0)) = 0) Then
                    Connection.Execute("Update t_r_sql_query_field Set FSort=@p1 Where FQueryID=@p2 And FQueryType=@p3 And FIndex=@p4", NewSort, ReportID, CInt(QueryType), r("FIndex"))
                End If
            Next
            Dim Free As String = f.Field("txtWhere").Text.Trim()
            If Free <> "" Then Wheres.Add(Free) : WhereDescs.Add(Free)
            WhereString = String.Join(" And ", Wheres.ToArray())
            WhereDepiction = String.Join(" 并且 ", WhereDescs.ToArray())
            OrderByString = String.Join(",", Orders.ToArray())
            OrderByDepiction = String.Join(",", OrderDescs.ToArray())
            f.Dispose()
            Return True
        End Function

        ' The value of the system variable Name ("@..."), Nothing when it is not set.
        Public Function GetSysVariableValue(ByVal Name As String, Optional ByVal a As Boolean = True, Optional ByVal FieldType As Object = Nothing) As Object
            If Connection Is Nothing Then Return Nothing
            Dim v As Object = Connection.GetSingleValue("Select FValue from t_r_syspara Where FKey=@p1", Name)
            If v Is Nothing OrElse IsDBNull(v) Then Return Nothing
            Return v
        End Function

        ' Expression with each system variable "@name" replaced by its value.
        Public Function SetSysPara(ByVal Expression As String) As String
            Return System.Text.RegularExpressions.Regex.Replace(Expression, "@\w+", Function(m As System.Text.RegularExpressions.Match)
                                                                                     Dim v As Object = GetSysVariableValue(m.Value)
                                                                                     Return If(v Is Nothing, m.Value, CStr(v))
                                                                                 End Function)
        End Function

        Private Function PeriodDay(ByVal Day As Integer) As Integer
            If Day > 0 Then Return Day
            Return CInt(Val(GetSysVariableValue("@periodday")))
        End Function

        ' First day of the accounting month Year/Month: the day after the cut-off day of the month before, or the 1st.
        Public Function GetPeriodStartDate(ByVal Year As Integer, ByVal Month As Integer, Optional ByVal Day As Integer = -1) As Date
            Dim d As Integer = PeriodDay(Day)
            If d <= 0 OrElse d >= 28 Then Return New Date(Year, Month, 1)
            Return New Date(Year, Month, d).AddMonths(-1).AddDays(1)
        End Function

        ' Last day of the accounting month Year/Month: the cut-off day, or the month's last day.
        Public Function GetPeriodEndDate(ByVal Year As Integer, ByVal Month As Integer, Optional ByVal Day As Integer = -1) As Date
            Dim d As Integer = PeriodDay(Day)
            If d <= 0 OrElse d >= 28 Then Return New Date(Year, Month, 1).AddMonths(1).AddDays(-1)
            Return New Date(Year, Month, d)
        End Function

        ' Puts the parameters of ReportID into Params: the period bounds, or the "@name"s of the report's source.
        Public Sub SetInitParameter(ByVal ReportID As String, ByVal ParameterType As ParameterTypeEnum, ByVal Params As ParameterCollection)
            If ParameterType = ParameterTypeEnum.PeriodSingleDate Then
                Params.AddName("@StartDate")
                Params.AddName("@EndDate")
                Exit Sub
            End If
            Dim Source As Object = Connection.GetSingleValue("Select FSourceString from t_r_main Where FReportID=@p1", ReportID)
            If Source Is Nothing OrElse IsDBNull(Source) Then Exit Sub
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(CStr(Source), "@\w+")
                Params.AddName(m.Value)
            Next
        End Sub
    End Class

    Public Class EventHandler
    End Class
End Namespace
