' 从Excel导入: the members its callers set before showing it (its job comes with a later issue).
Public Class frmImport
    Friend ProjID As Integer
    Friend Year As Integer
    Friend Month As Integer
End Class
