' 全部修改: the members its callers set before showing it (its job comes with a later issue).
Public Class frmChangeAll
    Friend ProjID As Integer
    Friend Grid As Easy.Win.EasyGrid
    Friend stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend stbHelp As System.Windows.Forms.ToolStripStatusLabel
End Class
