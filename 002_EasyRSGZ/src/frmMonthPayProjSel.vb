' 选择工资月份及方案: the members its callers set before showing it (its job comes with a later issue).
Public Class frmMonthPayProjSel
End Class
