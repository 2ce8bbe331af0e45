' 个人所得税参数设置: the members its callers set before showing it (its job comes with a later issue).
Public Class frmincomTaxParaSet
End Class
