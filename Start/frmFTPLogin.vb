''' <summary>
''' Declares the class frmFTPLogin; its body adds no members or behavior.
''' </summary>
Public Class frmFTPLogin

End Class
