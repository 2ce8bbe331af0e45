' Stand-in for the maker's framework Easy.Win (not available): shared pieces of the stand-in itself --
' the local value file, SQL value quoting, and the plain framework window (a grid and a tool bar) that the
' base-data manager, user manager, report viewer, bill centre, operation log and option screens are made of.
Namespace Easy.Win

    ' The framework's local values (ReadLocalValue/SaveLocalValue): "key<TAB>value" lines in User.ini beside Easy.Win.dll.
    Friend Class LocalStore
        Public Shared ReadOnly Property FileName As String
            Get
                Return System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(LocalStore).Assembly.Location), "User.ini")
            End Get
        End Property

        Private Shared Function Load() As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            If System.IO.File.Exists(FileName) Then
                For Each Line As String In System.IO.File.ReadAllLines(FileName, System.Text.Encoding.UTF8)
                    Dim p As Integer = Line.IndexOf(vbTab)
                    If p > 0 Then d(Line.Substring(0, p)) = Line.Substring(p + 1).Replace("\n", vbLf).Replace("\\", "\")
                Next
            End If
            Return d
        End Function

        Public Shared Function Read(ByVal Key As String, ByVal DefaultValue As Object) As String
            Dim d As Dictionary(Of String, String) = Load()
            If d.ContainsKey(Key) Then Return d(Key)
            If DefaultValue Is Nothing Then Return ""
            Return CStr(DefaultValue)
        End Function

        Public Shared Sub Save(ByVal Key As String, ByVal Value As Object)
            Dim d As Dictionary(Of String, String) = Load()
            d(Key) = If(Value Is Nothing, "", CStr(Value))
            Dim Lines As New List(Of String)
            For Each k As String In d.Keys
                Lines.Add(k & vbTab & d(k).Replace("\", "\\").Replace(vbLf, "\n"))
            Next
            System.IO.File.WriteAllLines(FileName, Lines.ToArray(), System.Text.Encoding.UTF8)
        End Sub
    End Class

    Friend Module SqlText
        ' A value as a T-SQL literal (for the stand-in's own statements).
        Public Function Q(ByVal Value As Object) As String
            If Value Is Nothing OrElse IsDBNull(Value) Then Return "NULL"
            If TypeOf Value Is Boolean Then Return If(CBool(Value), "1", "0")
            If TypeOf Value Is Date Then Return "'" & CDate(Value).ToString("yyyy-MM-dd HH:mm:ss") & "'"
            If IsNumeric(Value) AndAlso Not TypeOf Value Is String Then Return CStr(Value)
            Return "'" & CStr(Value).Replace("'", "''") & "'"
        End Function
    End Module

    ' The plain framework window: a tool bar, a grid showing a DataTable, a status line.
    Public Class FrameworkForm
        Inherits System.Windows.Forms.Form
        Public ToolBar As New ToolStrip
        Public Grid As New DataGridView
        Public Status As New Label
        Public Table As DataTable

        Public Sub New(ByVal Title As String)
            Me.Text = Title
            Me.Size = New Size(720, 480)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Grid.Dock = DockStyle.Fill
            Grid.ReadOnly = True
            Grid.AllowUserToAddRows = False
            Grid.AllowUserToDeleteRows = False
            Grid.Name = "Grid"
            Status.Dock = DockStyle.Bottom
            Status.Height = 20
            Status.Name = "Status"
            Me.Controls.Add(Grid)
            Me.Controls.Add(Status)
            Me.Controls.Add(ToolBar)
        End Sub

        Public Function AddButton(ByVal Name As String, ByVal Text As String, ByVal Handler As System.EventHandler) As ToolStripButton
            Dim b As New ToolStripButton(Text)
            b.Name = Name
            AddHandler b.Click, Handler
            ToolBar.Items.Add(b)
            Return b
        End Function

        Public Sub ShowTable(ByVal Value As DataTable)
            Table = Value
            Grid.DataSource = Value
        End Sub

        ' Runs Click of the tool button named Name (for the forms' own buttons).
        Public Sub ClickButton(ByVal Name As String)
            CType(ToolBar.Items(Name), ToolStripButton).PerformClick()
        End Sub
    End Class

    ' A plain window of labelled text fields with OK and Cancel.
    Public Class FieldsForm
        Inherits System.Windows.Forms.Form
        Public WithEvents btnOK As New Button
        Public btnCancel As New Button
        Public lblMessage As New Label
        Private NextTop As Integer = 12
        Public Event Accept(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)

        Public Sub New(ByVal Title As String)
            Me.Text = Title
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.MaximizeBox = False
            Me.MinimizeBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.ClientSize = New Size(380, 120)
            btnOK.Text = "确定(&O)"
            btnOK.Name = "btnOK"
            btnCancel.Text = "取消(&C)"
            btnCancel.Name = "btnCancel"
            btnCancel.DialogResult = DialogResult.Cancel
            lblMessage.Name = "lblMessage"
            lblMessage.ForeColor = Color.Red
            lblMessage.AutoSize = False
            Me.AcceptButton = btnOK
            Me.CancelButton = btnCancel
            Me.Controls.AddRange(New Control() {btnOK, btnCancel, lblMessage})
        End Sub

        Public Function AddField(ByVal Name As String, ByVal Caption As String, ByVal Value As String, Optional ByVal Password As Boolean = False, Optional ByVal Box As TextBox = Nothing) As TextBox
            Dim l As New Label
            l.Text = Caption
            l.Location = New Point(12, NextTop + 3)
            l.AutoSize = True
            Dim t As TextBox = If(Box, New TextBox)
            t.Name = Name
            t.Text = Value
            t.Location = New Point(110, NextTop)
            t.Width = 250
            If Password Then t.PasswordChar = "*"c
            Me.Controls.Add(l)
            Me.Controls.Add(t)
            NextTop += 28
            Layout1()
            Return t
        End Function

        Public Function AddLabel(ByVal Name As String, ByVal Text As String) As Label
            Dim l As New Label
            l.Name = Name
            l.Text = Text
            l.Location = New Point(12, NextTop + 3)
            l.Size = New Size(350, 20)
            Me.Controls.Add(l)
            NextTop += 24
            Layout1()
            Return l
        End Function

        Public Function Field(ByVal Name As String) As TextBox
            Return CType(Me.Controls(Name), TextBox)
        End Function

        Private Sub Layout1()
            lblMessage.Location = New Point(12, NextTop + 2)
            lblMessage.Size = New Size(350, 64)
            btnOK.Location = New Point(200, NextTop + 68)
            btnCancel.Location = New Point(285, NextTop + 68)
            Me.ClientSize = New Size(380, NextTop + 103)
        End Sub

        Private Sub btnOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnOK.Click
            Dim c As New System.ComponentModel.CancelEventArgs
            RaiseEvent Accept(Me, c)
            If Not c.Cancel Then
                Me.DialogResult = DialogResult.OK
                Me.Close()
            End If
        End Sub
    End Class
End Namespace
