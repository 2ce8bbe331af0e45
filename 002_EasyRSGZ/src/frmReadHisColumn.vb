' 读入历史数据: the members its callers set before showing it (its job comes with a later issue).
Public Class frmReadHisColumn
    Friend ProjID As Integer
    Friend ProjName As String
    Friend Year As Integer
    Friend Month As Integer
    Friend Grid As Easy.Win.EasyGrid
    Friend stbState As System.Windows.Forms.ToolStripStatusLabel
    Friend stbHelp As System.Windows.Forms.ToolStripStatusLabel
End Class
