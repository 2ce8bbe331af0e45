' 折行列设置: the members its callers set before showing it (its job comes with a later issue).
Public Class frmGztBreakSet
    Friend PrintID As String
End Class
