' 读入数据: the members its callers set before showing it (its job comes with a later issue).
Public Class frmReadUDFData
    Friend CommandName As String
    Friend ProjID As Integer
    Friend Year As Integer
    Friend Month As Integer
    Friend Grid As Easy.Win.EasyGrid
End Class
