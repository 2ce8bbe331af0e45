' 标准工资录入: the members its callers set before showing it (its job comes with a later issue).
Public Class frmStandardPayInput
End Class
