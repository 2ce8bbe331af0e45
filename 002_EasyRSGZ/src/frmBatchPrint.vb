' 批量打印: the members its callers set before showing it (its job comes with a later issue).
Public Class frmBatchPrint
    Friend Grid As Easy.Win.EasyGrid
End Class
