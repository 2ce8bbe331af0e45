' 生成银行报盘文件: the members its callers set before showing it (its job comes with a later issue).
Public Class frmBankText
    Friend ProjID As Integer
    Friend ProjName As String
    Friend Year As Integer
    Friend Month As Integer
    Friend pForm As frmPayMgr
End Class
