''' <summary>
''' Declares the class frmUpdate; its body adds no members or behavior.
''' </summary>
Public Class frmUpdate

End Class
