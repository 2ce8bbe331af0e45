' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.EasyWhere -- the where-dialog, system
' variables (rows "@name" of t_r_syspara, e.g. @periodday, the month-end cut-off day), accounting periods and
' report parameters.
Namespace Easy.Win.EasyWhere

    Public Enum QueryTypeEnum
        自定义查询 = 0
        表间查询 = 1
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

        ' The where-dialog: a condition and an order; True when confirmed.
        Public Function GetWhere(ByVal ReportID As String, ByVal QueryType As QueryTypeEnum, Optional ByVal a As Object = Nothing, Optional ByVal b As Boolean = False, Optional ByVal c As Object = Nothing) As Boolean
            Dim f As New FieldsForm("查询条件")
            f.Name = "frmWhere"
            f.AddField("txtWhere", "条件:", WhereString)
            f.AddField("txtOrderBy", "排序:", OrderByString)
            If f.ShowDialog() <> DialogResult.OK Then Return False
            WhereString = f.Field("txtWhere").Text.Trim()
            WhereDepiction = WhereString
            OrderByString = f.Field("txtOrderBy").Text.Trim()
            OrderByDepiction = OrderByString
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
