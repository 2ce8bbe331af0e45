Imports Easy.Win
Imports Easy.Win.EasyFC

' 数据读入命令管理: the user read commands of scheme ProjID (gz_readcommand: FCommandName, FCommandText, FVisible,
' FIndex, FTagColumnName, FSourceString). frmPayMgr puts the visible ones into its 数据 menu (CreateCommandMenu) and
' runs one through frmReadUDFData, all of them through frmReadAllData.
Friend Class frmGzReadCommandMgr
    ''' <summary>
    ''' Set by the caller before the form is shown; every query on this form is filtered by it, so
    ''' only this scheme's commands are listed and saved.
    ''' </summary>
    Friend ProjID As Integer
    Friend Month As Integer
    ' FCommandName of the command shown on the right; "" while a new one is typed.
    Dim EditName As String = ""
    ''' <summary>
    ''' True while LoadList rebinds lstCommand. Changing the DataSource raises SelectedIndexChanged,
    ''' so this stops ShowCommand from running against a list that is only half bound. LoadList
    ''' calls ShowCommand itself once the selection is settled.
    ''' </summary>
    Dim Loading As Boolean

    Private Sub frmGzReadCommandMgr_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        EasyUser.SetSkin(Me)
        cmbColumn.DisplayMember = "FColumnDesc"
        cmbColumn.ValueMember = "FColumnName"
        ' Bound before LoadList so that ShowCommand can pick a row's FTagColumnName by value.
        ' Columns with an empty FColumnDesc are left out, so such a column cannot be chosen as a
        ' target.
        cmbColumn.DataSource = CnnMain.GetDataTable("Select FColumnName,FColumnDesc from gz_column Where FProjID=@p1 And FColumnDesc<>'' order by FIndex", ProjID)
        LoadList("")
    End Sub

    ''' <summary>
    ''' Reloads the commands in FIndex order and reselects SelectName. After a save or delete, the
    ''' list then shows the new order and the right editor contents.
    ''' </summary>
    Private Sub LoadList(ByVal SelectName As String)
        Loading = True
        lstCommand.DisplayMember = "FCommandText"
        lstCommand.ValueMember = "FCommandName"
        lstCommand.DataSource = CnnMain.GetDataTable("Select * from gz_readcommand Where FProjID=@p1 order by FIndex", ProjID)
        Loading = False
        If lstCommand.Items.Count = 0 Then
            ' With no commands, the form opens on a blank new command instead of an empty editor
            ' bound to nothing.
            btnNew_Click(Nothing, Nothing)
        Else
            If SelectName <> "" Then lstCommand.SelectedValue = SelectName
            ' Falls back to the first command when SelectName is empty or is not in the list.
            If lstCommand.SelectedIndex < 0 Then lstCommand.SelectedIndex = 0
            ShowCommand()
        End If
    End Sub

    Private Sub ShowCommand()
        Dim dr As DataRowView = lstCommand.SelectedItem
        If dr Is Nothing Then Exit Sub
        ' Recording the row's name here makes the next Save update this row instead of inserting a
        ' new one.
        EditName = dr("FCommandName")
        txtCommandText.Text = IsNull(dr("FCommandText"), "")
        cmbColumn.SelectedValue = IsNull(dr("FTagColumnName"), "")
        nudIndex.Value = IsNull(dr("FIndex"), 0)
        chkVisible.Checked = IsNull(dr("FVisible"), False)
        txtSourceString.Text = IsNull(dr("FSourceString"), "")
    End Sub

    Private Sub lstCommand_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCommand.SelectedIndexChanged
        If Not Loading Then ShowCommand()
    End Sub

    Private Sub btnNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNew.Click
        EditName = ""
        txtCommandText.Text = ""
        cmbColumn.SelectedIndex = -1
        ' Places a new command after the existing ones. For example, with 3 commands listed the
        ' index defaults to 4.
        nudIndex.Value = lstCommand.Items.Count + 1
        chkVisible.Checked = True
        txtSourceString.Text = ""
        txtCommandText.Focus()
    End Sub

    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        If txtCommandText.Text.Trim = "" Then
            MsgBox("请输入命令名称！", MsgBoxStyle.Exclamation, ApplicationTitle)
            Exit Sub
        End If
        Dim Column As String = IsNull(cmbColumn.SelectedValue, "")
        If EditName = "" Then
            ' A new command gets the next free name cmdUDFRead<n>, the name of its menu command.
            Dim n As Integer = 1
            ' The existence check has no FProjID filter, so a generated name is unique across
            ' every scheme's commands. For example, if cmdUDFRead1 and cmdUDFRead2 exist, n stops
            ' at 3.
            Do While Val(CnnMain.GetSingleValue("Select count(*) from gz_readcommand Where FCommandName=@p1", "cmdUDFRead" & n)) > 0
                n += 1
            Loop
            EditName = "cmdUDFRead" & n
            CnnMain.Execute("Insert Into gz_readcommand(FProjID,FCommandName,FCommandText,FVisible,FTagColumnName,FIndex,FSourceString) Values(@p1,@p2,@p3,@p4,@p5,@p6,@p7)",
                            ProjID, EditName, txtCommandText.Text.Trim, chkVisible.Checked, Column, CInt(nudIndex.Value), txtSourceString.Text)
        Else
            ' FCommandName is never changed once it is inserted; only the other fields are
            ' rewritten for the row of this scheme.
            CnnMain.Execute("Update gz_readcommand Set FCommandText=@p1,FVisible=@p2,FTagColumnName=@p3,FIndex=@p4,FSourceString=@p5 Where FProjID=@p6 And FCommandName=@p7",
                            txtCommandText.Text.Trim, chkVisible.Checked, Column, CInt(nudIndex.Value), txtSourceString.Text, ProjID, EditName)
        End If
        ' Reselects the saved command by name, since its position may have moved with a changed
        ' FIndex.
        LoadList(EditName)
    End Sub

    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        ' A command that has not been saved yet has no row to delete.
        If EditName = "" Then Exit Sub
        If MsgBox("确定删除数据读入命令【" & txtCommandText.Text & "】？", MsgBoxStyle.YesNo + MsgBoxStyle.Question, ApplicationTitle) = MsgBoxResult.Yes Then
            CnnMain.Execute("Delete from gz_readcommand Where FProjID=@p1 And FCommandName=@p2", ProjID, EditName)
            LoadList("")
        End If
    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub
End Class
