' 会计期间设置: the members its callers set before showing it (its job comes with a later issue).
Public Class frmPeriodDaySet
End Class
