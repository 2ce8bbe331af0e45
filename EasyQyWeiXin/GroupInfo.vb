''' <summary>部门（department/list 返回的 department 数组的一项）</summary>
Public Class GroupInfo
    Public id As Integer
    Public name As String
    Public parentid As Integer
    Public order As Integer
End Class
