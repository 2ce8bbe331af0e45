' 数据接口设置: the members its callers set before showing it (its job comes with a later issue).
Public Class frmReadSumDataSet
    Friend ProjID As Integer
    Friend DataType As Short
End Class
