' 数据读入命令管理: the members its callers set before showing it (its job comes with a later issue).
Public Class frmGzReadCommandMgr
    Friend ProjID As Integer
    Friend Month As Integer
End Class
