' The module's shared state: connections, the framework objects, the signed-in user, the module's event hub,
' and the two helpers GetOrderBy and Help that the forms call.
Module ModMain
    Private m_CnnMain As Easy.Win.EasyDBConnection
    Private m_UserID As Integer
    Public CnnAccount As Easy.Win.EasyDBConnection
    Public EasyUser As New Easy.Win.EasyUser.EasyUser
    Public EasyBase As New Easy.Win.EasyBase.EasyBase
    Public EasyBill As New Easy.Win.EasyBill.EasyBill
    Public EasyWhere As New Easy.Win.EasyWhere.EasyWhere
    Public EasyReport As New Easy.Win.EasyReport.EasyReport
    Public EasyPrint As New Easy.Win.EasyPrint.EasyPrint
    Public ICDevice As New Easy.Win.ICDevice.ICDevice
    Public IEventHandler As New EventHandler
    Public ApplicationTitle As String = ""
    ' Item class "01" is the employee class.
    Public Employee_ItemClassID As String = "01"
    Public DisableRSGZScript As Boolean

    ' The main connection, handed on to the framework objects of this module.
    Public Property CnnMain() As Easy.Win.EasyDBConnection
        Get
            Return m_CnnMain
        End Get
        Set(ByVal Value As Easy.Win.EasyDBConnection)
            m_CnnMain = Value
            EasyBase.Connection = Value
            EasyBill.Connection = Value
            EasyWhere.Connection = Value
            EasyReport.Connection = Value
            EasyPrint.Connection = Value
            Easy.Win.QyWeiXin.WeiXin.Connection = Value
        End Set
    End Property

    Public Property UserID() As Integer
        Get
            Return m_UserID
        End Get
        Set(ByVal Value As Integer)
            m_UserID = Value
            EasyBase.UserID = Value
            EasyBill.UserID = Value
            EasyWhere.UserID = Value
            EasyReport.UserID = Value
            EasyPrint.UserID = Value
            Easy.Win.QyWeiXin.WeiXin.UserID = Value
        End Set
    End Property

    ' The saved order of query QueryID/QueryType: its t_r_sql_query_field rows sorted ascending (FSort 1) or
    ' descending (FSort 2), in FIndex order. Description gets the readable form ("" and "" when none).
    Public Function GetOrderBy(ByVal QueryID As String, ByVal QueryType As Integer, ByRef Description As String) As String
        Dim OrderBy As String = "", Depiction As String = ""
        Dim dt As DataTable = CnnMain.GetDataTable("Select FTableAlias,FFieldName,FCaption,FSort from t_r_sql_query_field Where FQueryID=@p1 And FQueryType=@p2 And FSort in (1,2) Order by FIndex", QueryID, QueryType)
        For Each row As DataRow In dt.Rows
            Dim TableAlias As String = Easy.Win.EasyFC.IsNull(row("FTableAlias"), "")
            OrderBy &= IIf(OrderBy = "", "", ",") & IIf(TableAlias = "", "", TableAlias & ".") & row("FFieldName") & IIf(row("FSort") = 2, " desc", "")
            Depiction &= IIf(Depiction = "", "", ",") & Easy.Win.EasyFC.IsNull(row("FCaption"), row("FFieldName")) & IIf(row("FSort") = 2, "(降序)", "")
        Next
        Description = Depiction
        Return OrderBy
    End Function

    ' Help for a form: the OnHelpClick subscribers first; unless one of them takes it over, the framework's help.
    Public Sub Help(ByVal Form As System.Windows.Forms.Form)
        Dim e As New EventHandler.OnHelpClickEventArgs
        IEventHandler.RaiseEventOnHelpClick(Form, e)
        If Not e.UnDoDefault Then EasyUser.Help(Form, Form.Text)
    End Sub
End Module
