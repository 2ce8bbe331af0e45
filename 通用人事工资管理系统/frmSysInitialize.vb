''' <summary>
''' Empties payroll, attendance, log and lock tables after a Yes/No prompt, running every statement
''' inside one transaction on Cnn. The OK button stays disabled until the confirm checkbox is
''' ticked, so initializing takes two deliberate actions. The keep-data checkbox chooses between
''' deleting item, standard and employee-record tables and only zeroing material stock. Any
''' exception rolls back and shows its message. Success logs the run and closes the form.
''' </summary>
Public Class frmSysInitialize

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' DefaultButton2 makes No the default answer, so pressing Enter cancels.
        If MsgBox("系统将要进行初始化，初始化后数据不可恢复，确定要进行系统初始化？", vbYesNo + vbQuestion + MsgBoxStyle.DefaultButton2) =
            MsgBoxResult.Yes Then
            Cnn.BeginTrans()
            Try
                Cnn.Execute("Delete from gz_pay")
                Cnn.Execute("Delete from gz_projects_pay")

                Dim dtTable As DataTable
                Dim drRow As DataRow
                ' Table names are read from the rows of t_m_DBTable, so every table registered
                ' there is emptied without being listed in code; an empty result adds no deletes.
                dtTable = Cnn.GetDataTable("Select FSQLTableName from t_m_DBTable")
                For Each drRow In dtTable.Rows
                    Cnn.Execute("Delete from " & drRow("FSQLTableName"))
                Next

                '2010年7月12日 初始化记录时，还需要清空考勤表
                Cnn.Execute("Delete from ChkLeave")
                Cnn.Execute("Delete from Check_His_Descript")
                Cnn.Execute("Delete from chk_Emp_Work_Month")
                Cnn.Execute("Delete from chk_Emp_Work_Total")
                Cnn.Execute("Delete from chk_Emp_WorkCard_Data")
                Cnn.Execute("Delete from chk_Emp_WorkScheme_Data")
                ' Dropping and re-adding FIndex as IDENTITY(1,1) restarts its numbering at 1 for
                ' rows inserted later.
                Cnn.Execute("Alter Table chk_Emp_WorkCard_Data DROP COLUMN  FIndex")
                Cnn.Execute("Alter Table chk_Emp_WorkCard_Data ADD FIndex int NOT NULL IDENTITY (1, 1)")

                ' Unchecked means basic data is wiped too; checked keeps it and only resets stock.
                If Not chkKeepEmpData.Checked Then
                    '2010年5月10日 当不保留基础资料数据时，还要删除岗位
                    '2010年5月25日 当不保留基础资料数据时，还要删除其他基础资料
                    Cnn.Execute("Delete from Gz_pay_Standard")
                    Cnn.Execute("Delete from t_Item")
                    Cnn.Execute("Delete from t_ItemGroup")
                    ' Same pattern as above: each table named in t_ItemClass is emptied.
                    dtTable = Cnn.GetDataTable("Select FSQLTableName from t_ItemClass")
                    For Each drRow In dtTable.Rows
                        Cnn.Execute("Delete from " & drRow("FSQLTableName"))
                    Next

                    '2011年3月1日 增加3个表
                    Cnn.Execute("Delete from Emp_Certificate")
                    Cnn.Execute("Delete from Emp_CommunityConnection")
                    Cnn.Execute("Delete from Emp_ManStory")
                    Cnn.Execute("Delete from Prod_WorkingProcedure")
                Else
                    '2010年6月8日 当保留基础资料数据时，还要删除物料表物料编码及库存
                    '这个表包含了价格、物料等，不能轻易删除，只能先把库存清零
                    Cnn.Execute("Update Base_gz_Materiel set FStockNumber=0,FStockMoney=0")
                End If

                ' The key tables keep their rows; only FMaxKey is blanked.
                Cnn.Execute("update t_m_form set FMaxKey=''")
                Cnn.Execute("update t_DBKey set FMaxKey=''")
                '以下为系统基本表
                '关于t_id，由于不是所有的表都有ID字段，所以不能清空，如果该两个表都清空，那么别的表肯定对不上
                Cnn.Execute("Delete from t_Message")
                '关于t_LockData，只能解决掉，否则所有用户都不能进行修改对话框
                Cnn.Execute("Delete from t_LockData")
                Cnn.Execute("Delete from t_OperateLog")

                ' The completion log, message and close happen only after commit; an exception
                ' before this point skips all three.
                Cnn.CommitTrans()
                '写完成日志
                EasyUser.WriteOperateLog("系统初始化！", 0)
                MsgBox("初始化完毕！", vbInformation)
                Me.Close()
            Catch ex As System.Exception
                Cnn.RollbackTrans()
                MsgBox("初始化失败，错误信息：" & ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End If
    End Sub

    Private Sub chkConfirm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles chkConfirm.CheckedChanged
        ' Ties OK to the confirm checkbox, so clearing the tick disables it again.
        btnOK.Enabled = chkConfirm.Checked
    End Sub

    Private Sub frmSysInitialize_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
    End Sub

    Private Sub btnDBBackup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles btnDBBackup.Click
        ' A backup can be started from this form; initializing does not check whether one was
        ' made.
        EasyUser.DBBackup()
    End Sub
End Class
