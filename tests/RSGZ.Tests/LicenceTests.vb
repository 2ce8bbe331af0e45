Imports Xunit

' The edition gates of EasyRSGZ: payroll opens for no key or "人事工资", the attendance reports only with no key.
Public Class LicenceTests
    <Fact>
    Public Sub PayrollNeedsThePayrollEditionAndAttendanceTheFullOne()
        Dim RSGZ As New EasyRSGZ.EasyRSGZ
        Dim Opened As New List(Of String)
        Dim D As New Db
        RSGZ.Connection = D.Cnn
        Try
            ' The key is shared static state: with "人事" PayMgr is refused, and with "人事工资"
            ' WorkCardDataMgr is refused. Neither refusal may open a window, which the empty
            ' Opened list checks before the allowed call adds to it.
            Easy.Win.EasyUser.EasyUser.RegisterAttachKey = "人事"
            Assert.Contains("对不起，您没有购买此模块！ ", Db.Drive(Sub() RSGZ.PayMgr(), Sub(f) Opened.Add(f.Name)))
            Easy.Win.EasyUser.EasyUser.RegisterAttachKey = "人事工资"
            Assert.Contains("对不起，您没有购买此模块！ ", Db.Drive(Sub() RSGZ.WorkCardDataMgr(), Sub(f) Opened.Add(f.Name)))
            Assert.Empty(Opened)
            Db.Drive(Sub() RSGZ.PayMgr(), Sub(f)
                                              Opened.Add(f.Name)
                                              f.Close()
                                          End Sub)
            Assert.Equal({"frmMonthPayProjSel"}, Opened.ToArray())
        Finally
            D.Dispose()
            ' The key is reset in Finally so that later tests start with an empty key even when an
            ' assertion here fails.
            Easy.Win.EasyUser.EasyUser.RegisterAttachKey = ""
        End Try
    End Sub
End Class
