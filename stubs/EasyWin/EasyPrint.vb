' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.EasyPrint -- printing a grid or a bill
' window as a table of text (print preview window with its events, printing, export to a text file), and the
' choice of a print template (rows of t_PrintTemplate: FTemplateClass, FItemClassID, FName).
' Printing goes to a file: each print job is a text file in the folder Print beside Easy.Win.dll.
Namespace Easy.Win.EasyPrint

    Public Enum PrintTemplateClassEnum
        HR_档案变动 = 1
    End Enum

    Public Enum PrintTemplateTypeEnum
        表样 = 0
        套打 = 1
    End Enum

    Public Class PrintObject
        Public obj As Object
    End Class

    ' The preview window's extra commands.
    Public Class PreviewCommands
        Friend ToolBar As ToolStrip
        Friend Click As Action(Of String)
        Public Sub AddCommand(ByVal Name As String, ByVal Text As String, ByVal Index As Integer, Optional ByVal Image As Image = Nothing)
            Dim b As New ToolStripButton(Text, Image)
            b.Name = Name
            AddHandler b.Click, Sub() Click(Name)
            ToolBar.Items.Insert(Math.Min(Index, ToolBar.Items.Count), b)
        End Sub
    End Class

    Public Class EasyPrint
        Public Connection As Easy.Win.EasyDBConnection
        Public UserID As Integer
        ' Keep SingleRows grid rows together on a page (payslips).
        Public SingleRowPrint As Boolean
        Public SingleRows As Integer = 1
        Private m_Event As New EventHandler
        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return m_Event
            End Get
        End Property

        ' The lines of text of a grid (EasyGrid / report grid: header and rows) or a bill window (its fields).
        Private Function TextOf(ByVal Data As Object) As List(Of String)
            Dim Lines As New List(Of String)
            If Data Is Nothing Then Return Lines
            If TypeOf Data Is DataGridView Then
                Dim g As DataGridView = CType(Data, DataGridView)
                Dim h As New List(Of String)
                For Each c As DataGridViewColumn In g.Columns
                    If c.Visible Then h.Add(c.HeaderText)
                Next
                Lines.Add(String.Join(vbTab, h.ToArray()))
                For Each r As DataGridViewRow In g.Rows
                    Dim v As New List(Of String)
                    For Each c As DataGridViewColumn In g.Columns
                        If c.Visible Then v.Add(CStr(Easy.Win.EasyFC.IsNull(r.Cells(c.Index).Value, "")))
                    Next
                    Lines.Add(String.Join(vbTab, v.ToArray()))
                Next
            ElseIf TypeOf Data Is Form Then
                For Each c As Control In CType(Data, Form).Controls
                    If TypeOf c Is TextBox Then Lines.Add(c.Name & ": " & c.Text)
                Next
                If TypeOf Data Is Easy.Win.EasyBill.DataWindow AndAlso Data.Grid IsNot Nothing Then Lines.AddRange(TextOf(Data.Grid))
            Else
                ' The visible columns; with SingleRowPrint every SingleRows rows make one slip (a single-row slip repeats
                ' the header), slips parted by a cut line.
                Dim h As New List(Of String)
                For i As Integer = 0 To Data.Cols.Count - 1
                    If Data.Cols(i).Visible Then h.Add(CStr(Data.Cols(i).Caption))
                Next
                Dim Header As String = String.Join(vbTab, h.ToArray())
                If Not SingleRowPrint Then Lines.Add(Header)
                For r As Integer = 0 To Data.Rows.Count - 1
                    If SingleRowPrint AndAlso r Mod Math.Max(SingleRows, 1) = 0 Then
                        If r > 0 Then Lines.Add("- - - - - - - - - - - - - - - - - - - -")
                        If SingleRows <= 1 Then Lines.Add(Header)
                    End If
                    Dim v As New List(Of String)
                    For i As Integer = 0 To Data.Cols.Count - 1
                        If Data.Cols(i).Visible Then v.Add(CStr(Easy.Win.EasyFC.IsNull(Data.Item(r, i), "")))
                    Next
                    Lines.Add(String.Join(vbTab, v.ToArray()))
                Next
            End If
            Return Lines
        End Function

        ' The page text of a print job: the title, then the lines of the data.
        Private Function PageText(ByVal Title As String, ByVal Data As Object) As String
            Dim Lines As List(Of String) = TextOf(Data)
            Lines.Insert(0, Title)
            Return String.Join(vbCrLf, Lines.ToArray())
        End Function

        ' Parses the two call shapes: (printID, data, title, ...) and (templateClass, "", title, "", dataWindow[, preview]).
        Private Shared Sub Args(ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, ByVal a5 As Object, ByRef PrintID As String, ByRef Data As Object, ByRef Title As String, ByRef TypeID As PrintTemplateTypeEnum)
            If TypeOf a1 Is PrintTemplateClassEnum Then
                PrintID = CStr(a3) : Data = a5 : Title = CStr(a3) : TypeID = PrintTemplateTypeEnum.套打
            Else
                PrintID = CStr(a1) : Data = a2 : Title = CStr(a3) : TypeID = PrintTemplateTypeEnum.表样
            End If
        End Sub

        ' The print preview window; PreviewFormLoad may add commands, whose clicks raise PreviewCommandClick.
        Public Sub Preview(ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, Optional ByVal a4 As Object = Nothing, Optional ByVal a5 As Object = Nothing, Optional ByVal a6 As Object = Nothing, Optional ByVal a7 As Object = Nothing, Optional ByVal a8 As Object = Nothing, Optional ByVal a9 As Object = Nothing)
            Dim PrintID As String = "", Data As Object = Nothing, Title As String = "", TypeID As PrintTemplateTypeEnum
            Args(a1, a2, a3, a5, PrintID, Data, Title, TypeID)
            Dim f As New Form
            f.Name = "frmPrintPreview"
            f.Text = "打印预览 - " & Title
            f.Size = New Size(800, 600)
            Dim View As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both, .WordWrap = False, .Name = "txtPage"}
            View.Font = New Font(FontFamily.GenericMonospace, 10)
            View.Text = PageText(Title, Data)
            AddHandler f.Shown, Sub() View.Select(0, 0)
            Dim Bar As New ToolStrip
            Dim PrintButton As New ToolStripButton("打印")
            PrintButton.Name = "cmdPrint"
            AddHandler PrintButton.Click, Sub() Print(a1, a2, a3, a4, a5, a6)
            Bar.Items.Add(PrintButton)
            f.Controls.Add(View)
            f.Controls.Add(Bar)
            Dim Objects() As PrintObject = {New PrintObject With {.obj = Data}}
            Dim Commands As New PreviewCommands With {.ToolBar = Bar}
            Commands.Click = Sub(Name As String)
                                 Dim e As New EventHandler.PreviewCommandClickEventArgs(TypeID, PrintID, Name, Objects)
                                 m_Event.RaisePreviewCommandClick(Me, e)
                                 If e.ReGenerateDocument Then View.Text = PageText(Title, Data)
                             End Sub
            m_Event.RaisePreviewFormLoad(Me, New EventHandler.PreviewFormLoadEventArgs(TypeID, PrintID, Commands))
            f.ShowDialog()
            f.Dispose()
        End Sub

        Public Sub Print(ByVal a1 As Object, ByVal a2 As Object, ByVal a3 As Object, Optional ByVal a4 As Object = Nothing, Optional ByVal a5 As Object = Nothing, Optional ByVal a6 As Object = Nothing)
            Dim PrintID As String = "", Data As Object = Nothing, Title As String = "", TypeID As PrintTemplateTypeEnum
            Args(a1, a2, a3, a5, PrintID, Data, Title, TypeID)
            Try
                Dim Folder As String = System.IO.Path.Combine(System.IO.Path.GetDirectoryName(GetType(EasyPrint).Assembly.Location), "Print")
                System.IO.Directory.CreateDirectory(Folder)
                Dim Name As String = Format(Now, "yyyyMMdd-HHmmss-fff") & "-" & PrintID
                For Each c As Char In System.IO.Path.GetInvalidFileNameChars()
                    Name = Name.Replace(c, "_"c)
                Next
                Dim FileName As String = System.IO.Path.Combine(Folder, Name & ".txt")
                Dim n As Integer = 1
                Do While System.IO.File.Exists(FileName)
                    n += 1
                    FileName = System.IO.Path.Combine(Folder, Name & "-" & n & ".txt")
                Loop
                System.IO.File.WriteAllText(FileName, PageText(Title, Data) & vbCrLf, System.Text.Encoding.UTF8)
            Catch ex As Exception
                MsgBox("打印失败：" & ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Sub

        ' Writes the grid as tab-separated text into the chosen file.
        Public Sub ExportData(ByVal Name As String, ByVal a As String, ByVal Grid As Object, Optional ByVal b As Boolean = True, Optional ByVal c As Boolean = True, Optional ByVal Title As String = "")
            Dim f As New FieldsForm("导出数据")
            f.Name = "frmExport"
            f.AddField("txtFile", "文件:", System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), Name & ".txt"))
            AddHandler f.Accept, Sub(s As Object, e As System.ComponentModel.CancelEventArgs)
                                     Try
                                         Dim Lines As List(Of String) = TextOf(Grid)
                                         Lines.Insert(0, Title)
                                         System.IO.File.WriteAllLines(f.Field("txtFile").Text, Lines.ToArray(), System.Text.Encoding.UTF8)
                                     Catch ex As Exception
                                         e.Cancel = True
                                         f.lblMessage.Text = ex.Message
                                     End Try
                                 End Sub
            f.ShowDialog()
            f.Dispose()
        End Sub

        ' Lets the user choose a print template of the class; returns its name, "" when none is chosen.
        Public Function PrintFormatSel(ByVal TemplateClass As PrintTemplateClassEnum, ByVal ItemClassID As String, ByVal Owner As Object, ByVal Key As String, Optional ByVal a As Boolean = True) As String
            Dim f As New FrameworkForm("选择打印格式")
            f.Name = "frmPrintFormatSel"
            f.ShowTable(Connection.GetDataTable("Select FName from t_PrintTemplate Where FTemplateClass=@p1 And FItemClassID=@p2", CInt(TemplateClass), ItemClassID))
            f.AddButton("cmdOK", "确定", Sub() f.DialogResult = DialogResult.OK)
            Dim Name As String = ""
            If f.ShowDialog() = DialogResult.OK AndAlso f.Grid.CurrentRow IsNot Nothing Then Name = CStr(f.Grid.CurrentRow.Cells("FName").Value)
            f.Dispose()
            Return Name
        End Function
    End Class

    Public Class EventHandler
        Public Class PreviewFormLoadEventArgs
            Inherits System.EventArgs
            Public ReadOnly PrintTypeID As PrintTemplateTypeEnum
            Public ReadOnly PrintID As String
            Public ReadOnly Commands As PreviewCommands
            Public Sub New(ByVal PrintTypeID As PrintTemplateTypeEnum, ByVal PrintID As String, ByVal Commands As PreviewCommands)
                Me.PrintTypeID = PrintTypeID
                Me.PrintID = PrintID
                Me.Commands = Commands
            End Sub
        End Class
        Public Class PreviewCommandClickEventArgs
            Inherits System.EventArgs
            Public ReadOnly PrintTypeID As PrintTemplateTypeEnum
            Public ReadOnly PrintID As String
            Public ReadOnly CommandName As String
            Public ReadOnly PrintObject() As PrintObject
            Public ReGenerateDocument As Boolean
            Public Sub New(ByVal PrintTypeID As PrintTemplateTypeEnum, ByVal PrintID As String, ByVal CommandName As String, ByVal PrintObject() As PrintObject)
                Me.PrintTypeID = PrintTypeID
                Me.PrintID = PrintID
                Me.CommandName = CommandName
                Me.PrintObject = PrintObject
            End Sub
        End Class

        Public Event PreviewFormLoad(ByVal sender As Object, ByVal e As PreviewFormLoadEventArgs)
        Public Event PreviewCommandClick(ByVal sender As Object, ByVal e As PreviewCommandClickEventArgs)

        Friend Sub RaisePreviewFormLoad(ByVal sender As Object, ByVal e As PreviewFormLoadEventArgs)
            RaiseEvent PreviewFormLoad(sender, e)
        End Sub
        Friend Sub RaisePreviewCommandClick(ByVal sender As Object, ByVal e As PreviewCommandClickEventArgs)
            RaiseEvent PreviewCommandClick(sender, e)
        End Sub
    End Class
End Namespace
