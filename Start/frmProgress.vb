''' <summary>
''' Declares the class frmProgress; its body adds no members or behavior.
''' </summary>
Public Class frmProgress

End Class
