' 签到: the members its callers set before showing it (its job comes with a later issue).
Public Class frmSignIn
End Class
