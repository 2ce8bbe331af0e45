Imports Xunit

' 电脑打卡 (EasyRSGZ.ComputerReadCardTime → frmWorkCardTimeRead), as frmMain's "ReadCard" command runs it.
Public Class AttendanceTests
    <Fact>
    Public Sub CardPunchRecordsTheEmployeeAndRefusesAnUnknownCard()
        Using D As New Db
            D.Cnn.Execute("Insert Into Base_Dept(FCode,FName,FFullName,FNodeKey) Values('01','生产部','生产部','01')")
            D.Cnn.Execute("Insert Into t_Employee(FCode,FName,FParentID,FWorkCardID) Values('E001','张三',1,'C100')")
            Dim RSGZ As New EasyRSGZ.EasyRSGZ
            RSGZ.Connection = D.Cnn
            Dim Shown As New List(Of String)
            Db.Drive(Sub() RSGZ.ComputerReadCardTime(),
                     Sub(f As Form)
                         If f.Name <> "frmWorkCardTimeRead" Then Exit Sub
                         For Each Card As String In {" C100 ", "C999"}
                             Db.Find(Of TextBox)(f, "txtCardNo").Text = Card
                             Db.Find(Of Button)(f, "btnRead").PerformClick()
                             Shown.Add(Db.Find(Of Control)(f, "txtEmpCode").Text & "/" & Db.Find(Of Control)(f, "txtEmpName").Text & "/" & Db.Find(Of TextBox)(f, "txtCardNo").Text)
                         Next
                         f.Close()
                     End Sub)
            Assert.Equal({"E001/张三/", "无效！/无效！/"}, Shown.ToArray())
            Assert.Equal(1, CInt(D.Value("Select count(*) from chk_Emp_WorkCard_Data")))
            Dim Punch As DataRow = D.Connect().GetSingleRow("Select FEmpID,FDeptID,FCardID,FDate,FDateTime from chk_Emp_WorkCard_Data")
            Assert.Equal("1|1|C100|" & Format(Today, "yyyy-MM-dd"), Punch("FEmpID") & "|" & Punch("FDeptID") & "|" & Punch("FCardID") & "|" & Format(CDate(Punch("FDate")), "yyyy-MM-dd"))
            Assert.InRange(CDate(Punch("FDateTime")), Now.AddMinutes(-1), Now.AddSeconds(1))
        End Using
    End Sub
End Class
