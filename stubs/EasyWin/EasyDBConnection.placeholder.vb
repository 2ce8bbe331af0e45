' PLACEHOLDER (compile only) for Easy.Win.EasyDBConnection until the SQL Server stand-in (branch db) is merged;
' this file is removed when that merge comes in.
Namespace Easy.Win
    Public Class EasyDBConnection
        Public ConnectionString As String = ""
        Public CommandTimeout As Integer = 30
        Public ReadOnly Property TransBegined As Boolean
            Get
                Return False
            End Get
        End Property
        Public ReadOnly Property Connection As Object
            Get
                Throw New NotImplementedException()
            End Get
        End Property
        Public Sub Open()
            Throw New NotImplementedException()
        End Sub
        Public Sub Close()
        End Sub
        Public Function Execute(ByVal SQL As String) As Integer
            Throw New NotImplementedException()
        End Function
        Public Function Execute(ByVal SQL As String, ByVal ParamArray Values() As Object) As Integer
            Throw New NotImplementedException()
        End Function
        Public Function GetSingleValue(ByVal SQL As String) As Object
            Throw New NotImplementedException()
        End Function
        Public Function GetSingleValue(ByVal SQL As String, ByVal ParamArray Values() As Object) As Object
            Throw New NotImplementedException()
        End Function
        Public Function GetSingleRow(ByVal SQL As String) As DataRow
            Throw New NotImplementedException()
        End Function
        Public Function GetSingleRow(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataRow
            Throw New NotImplementedException()
        End Function
        Public Function GetDataTable(ByVal SQL As String) As DataTable
            Throw New NotImplementedException()
        End Function
        Public Function GetDataTable(ByVal SQL As String, ByVal ParamArray Values() As Object) As DataTable
            Throw New NotImplementedException()
        End Function
        Public Function TableExists(ByVal Name As String) As Boolean
            Throw New NotImplementedException()
        End Function
        Public Sub BeginTrans()
        End Sub
        Public Sub CommitTrans()
        End Sub
        Public Sub RollbackTrans()
        End Sub
        Public Function NewCommand(ByVal SQL As String) As Object
            Throw New NotImplementedException()
        End Function
        Public Function NewDataAdapter(ByVal Command As Object) As Object
            Throw New NotImplementedException()
        End Function
    End Class
End Namespace
