''' <summary>
''' Lets code in this assembly notify outside subscribers of form load, data reading, checking or
''' unchecking pay and on-work data, and help clicks. Each public event is paired with a Friend
''' method that only raises it, so outside code can handle these events but not raise them.
''' Arguments travel in nested classes with public fields that handlers may change.
''' </summary>
Public Class EventHandler

#Region "    单据管理初始化"
    Public Event ManageFormLoad(ByVal sender As Object, ByVal e As ManageFormLoadEventArgs)
    ''' <summary>
    ''' RaiseEvent calls each attached handler synchronously, in turn, with the same args object,
    ''' and does nothing when no handler is attached.
    ''' </summary>
    Friend Sub RaiseEventManageFormLoad(ByVal sender As Object, ByVal e As ManageFormLoadEventArgs)
        RaiseEvent ManageFormLoad(sender, e)
    End Sub
    Public Class ManageFormLoadEventArgs
        Public ProjID As Integer
        Public Grid As Easy.Win.EasyGrid
    End Class
#End Region

#Region "    按钮触发"
    Public Event OnReadData(ByVal sender As Object, ByVal e As OnReadDataEventArgs)
    Friend Sub RaiseEventOnReadData(ByVal sender As Object, ByVal e As OnReadDataEventArgs)
        RaiseEvent OnReadData(sender, e)
    End Sub
    Public Class OnReadDataEventArgs
        Public ProjID As Integer
        Public Year As Integer
        Public Month As Integer
        Public SrcDataTable As System.Data.DataTable
        Public DataType As Integer
        Public StartDate As Date '开始时间
        Public EndDate As Date '结束时间
    End Class
    Public Event OnCheckPayData(ByVal sender As Object, ByVal e As CheckPayDataEventArgs)
    Friend Sub RaiseEventOnCheckPayData(ByVal sender As Object, ByVal e As CheckPayDataEventArgs)
        RaiseEvent OnCheckPayData(sender, e)
    End Sub
    Public Event OnUnCheckPayData(ByVal sender As Object, ByVal e As CheckPayDataEventArgs)
    Friend Sub RaiseEventOnUnCheckPayData(ByVal sender As Object, ByVal e As CheckPayDataEventArgs)
        RaiseEvent OnUnCheckPayData(sender, e)
    End Sub
    ''' <summary>
    ''' One args type serves both the check and uncheck pay events, so a handler can't tell which
    ''' one fired from the args alone.
    ''' </summary>
    Public Class CheckPayDataEventArgs
        Public ProjID As Integer
        Public Year As Integer
        Public Month As Integer
        ''' <summary>
        ''' Stays False unless a handler sets it; because handlers share one args object, the caller
        ''' sees whatever value the last writer left once the raise method returns.
        ''' </summary>
        Public Cancel As Boolean
    End Class


    Public Event OnCheckOnWorkData(ByVal sender As Object, ByVal e As CheckOnWorkDataEventArgs)
    Friend Sub RaiseEventOnCheckOnWorkData(ByVal sender As Object, ByVal e As CheckOnWorkDataEventArgs)
        RaiseEvent OnCheckOnWorkData(sender, e)
    End Sub
    Public Event OnUnCheckOnWorkData(ByVal sender As Object, ByVal e As CheckOnWorkDataEventArgs)
    Friend Sub RaiseEventOnUnCheckOnWorkData(ByVal sender As Object, ByVal e As CheckOnWorkDataEventArgs)
        RaiseEvent OnUnCheckOnWorkData(sender, e)
    End Sub
    Public Class CheckOnWorkDataEventArgs
        Public Year As Integer
        Public Month As Integer
        Public Cancel As Boolean

    End Class
#End Region

#Region "帮助键事件"
    Public Event OnHelpClick(ByVal sender As Object, ByVal e As OnHelpClickEventArgs)
    Friend Sub RaiseEventOnHelpClick(ByVal sender As Object, ByVal e As OnHelpClickEventArgs)
        RaiseEvent OnHelpClick(sender, e)
    End Sub
    Public Class OnHelpClickEventArgs
        ''' <summary>
        ''' Like Cancel, stays False unless a handler sets it, and the raise method's caller can
        ''' read it after that method returns.
        ''' </summary>
        Public UnDoDefault As Boolean
    End Class
#End Region

End Class
