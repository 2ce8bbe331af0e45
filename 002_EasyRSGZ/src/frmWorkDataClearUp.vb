' 考勤数据整理: the members its callers set before showing it (its job comes with a later issue).
Public Class frmWorkDataClearUp
End Class
