' 工资方案分配: the members its callers set before showing it (its job comes with a later issue).
Public Class frmDistributeProj
End Class
