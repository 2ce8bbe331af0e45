' 工资方案管理: the members its callers set before showing it (its job comes with a later issue).
Public Class frmGzColumn
End Class
