' 自定义导出: the members its callers set before showing it (its job comes with a later issue).
Public Class frmExport
    Friend ProjID As Integer
    Friend Grid As Easy.Win.EasyGrid
End Class
