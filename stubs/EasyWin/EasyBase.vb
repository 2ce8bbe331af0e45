' Stand-in for the maker's framework Easy.Win (not available): Easy.Win.EasyBase -- the basic-data manager
' (item classes of t_ItemClass, each kept in the table FSQLTableName), item editing, selection dialogs and the
' department tree, with the events it raises (delete, import, field change, save, help, about).
Namespace Easy.Win.EasyBase

    Public Class EasyBase
        Public Connection As Easy.Win.EasyDBConnection
        Public UserID As Integer
        Public StatusBarStatePanel As Object
        Private m_Event As New EventHandler
        Public ReadOnly Property EventHandler As EventHandler
            Get
                Return m_Event
            End Get
        End Property

        Private Function TableOf(ByVal ItemClassID As String) As String
            Return CStr(Easy.Win.EasyFC.IsNull(Connection.GetSingleValue("Select FSQLTableName from t_ItemClass Where FItemClassID=@p1", ItemClassID), ""))
        End Function

        ' The SELECT of an item class's table (alias t).
        Public Function GetBasicSQL(ByVal ItemClassID As String, Optional ByVal WithDisabled As Boolean = True) As String
            Return "Select t.* from " & TableOf(ItemClassID) & " t" & If(WithDisabled, "", " Where IsNull(t.FDisabled,0)=0")
        End Function

        ' The basic-data manager: item classes on the tool bar's list, the chosen class's items in the grid.
        Public Sub Show(Optional ByVal Owner As Form = Nothing)
            Dim f As New FrameworkForm("基础资料管理")
            f.Name = "frmBaseMgr"
            Dim Classes As DataTable = Connection.GetDataTable("Select FItemClassID,FName,FSQLTableName from t_ItemClass order by FItemClassID")
            Dim cbo As New ToolStripComboBox("cboItemClass")
            cbo.DropDownStyle = ComboBoxStyle.DropDownList
            For Each r As DataRow In Classes.Rows
                cbo.Items.Add(r("FItemClassID") & " " & r("FName"))
            Next
            f.ToolBar.Items.Add(cbo)
            Dim ClassID As Func(Of String) = Function() If(cbo.SelectedIndex < 0, "", CStr(Classes.Rows(cbo.SelectedIndex)("FItemClassID")))
            Dim Reload As Action = Sub()
                                       If ClassID() <> "" Then f.ShowTable(Connection.GetDataTable(GetBasicSQL(ClassID())))
                                   End Sub
            AddHandler cbo.SelectedIndexChanged, Sub() Reload()
            f.AddButton("cmdEdit", "修改", Sub()
                                               If f.Grid.CurrentRow IsNot Nothing Then
                                                   BasicItemEdit(ClassID(), f.Grid.CurrentRow.Cells("FID").Value, Nothing, True)
                                                   Reload()
                                               End If
                                           End Sub)
            f.AddButton("cmdDelete", "删除", Sub()
                                                 If f.Grid.CurrentRow IsNot Nothing Then
                                                     DeleteItem(ClassID(), CInt(f.Grid.CurrentRow.Cells("FID").Value))
                                                     Reload()
                                                 End If
                                             End Sub)
            f.AddButton("cmdLogicDelete", "作废", Sub()
                                                      If f.Grid.CurrentRow IsNot Nothing Then
                                                          DeleteItem(ClassID(), CInt(f.Grid.CurrentRow.Cells("FID").Value), True)
                                                          Reload()
                                                      End If
                                                  End Sub)
            f.AddButton("cmdImport", "引入", Sub()
                                                 If ClassID() <> "" AndAlso ImportFile(ClassID()) Then Reload()
                                             End Sub)
            f.AddButton("cmdHelp", "帮助", Sub()
                                               Dim e As New EventHandler.CommandClickEventArgs("cmdHelp")
                                               m_Event.RaiseOnHelpClick(Me, e)
                                           End Sub)
            f.AddButton("cmdAbout", "关于", Sub()
                                                Dim e As New EventHandler.CommandClickEventArgs("cmdAbout")
                                                m_Event.RaiseOnAboutClick(Me, e)
                                            End Sub)
            If cbo.Items.Count > 0 Then cbo.SelectedIndex = 0
            f.ShowDialog(Owner)
            f.Dispose()
        End Sub

        ' Deletes an item inside a transaction (a logical delete only marks it FDisabled=1); BasicAfterDelete may cancel it.
        Public Function DeleteItem(ByVal ItemClassID As String, ByVal ItemID As Integer, Optional ByVal LogicDelete As Boolean = False) As Boolean
            Connection.BeginTrans()
            Try
                If LogicDelete Then
                    Connection.Execute("Update " & TableOf(ItemClassID) & " Set FDisabled=1 Where FID=" & ItemID)
                Else
                    Connection.Execute("Delete from " & TableOf(ItemClassID) & " Where FID=" & ItemID)
                End If
                Dim e As New EventHandler.BasicDeleteEventArgs(ItemClassID, ItemID, LogicDelete)
                m_Event.RaiseBasicAfterDelete(Me, e)
                If e.Cancel Then
                    If Connection.TransBegined Then Connection.RollbackTrans()
                    Return False
                End If
                Connection.CommitTrans()
                Return True
            Catch ex As Exception
                If Connection.TransBegined Then Connection.RollbackTrans()
                MsgBox("删除失败：" & ex.Message, MsgBoxStyle.Exclamation)
                Return False
            End Try
        End Function

        ' Adds items from rows of Items (columns named as the class table's fields); each new item is announced.
        Public Sub ImportItems(ByVal ItemClassID As String, ByVal Items As DataTable)
            Dim Table As String = TableOf(ItemClassID)
            For Each r As DataRow In Items.Rows
                Dim Cols As New List(Of String), Names As New List(Of String), Vals As New List(Of Object)
                For Each c As DataColumn In Items.Columns
                    Cols.Add(c.ColumnName)
                    Vals.Add(r(c))
                    Names.Add("@p" & Vals.Count)
                Next
                Connection.Execute("Insert Into " & Table & "(" & String.Join(",", Cols.ToArray()) & ") Values(" & String.Join(",", Names.ToArray()) & ")", Vals.ToArray())
                Dim ID As Integer = CInt(Connection.GetSingleValue("Select max(FID) from " & Table))
                m_Event.RaiseOnImportBasicDataItemComplete(Me, New EventHandler.OnImportBasicDataItemCompleteEventArgs(ItemClassID, ID))
            Next
        End Sub

        ' 引入: a text file (UTF-8; first line the field names, then one item a line, fields separated by tabs) into the class.
        Public Function ImportFile(ByVal ItemClassID As String) As Boolean
            Dim f As New FieldsForm("引入基础资料")
            f.Name = "frmImportBasicData"
            f.AddField("txtFile", "文件:", "")
            AddHandler f.Accept, Sub(s As Object, e As System.ComponentModel.CancelEventArgs)
                                     Try
                                         Dim Lines() As String = System.IO.File.ReadAllLines(f.Field("txtFile").Text, System.Text.Encoding.UTF8)
                                         Dim Items As New DataTable
                                         For Each Name As String In Lines(0).Split(ControlChars.Tab)
                                             Items.Columns.Add(Name.Trim())
                                         Next
                                         For Each Line As String In Lines.Skip(1)
                                             If Line.Trim() = "" Then Continue For
                                             Dim r As DataRow = Items.NewRow()
                                             Dim v() As String = Line.Split(ControlChars.Tab)
                                             For i As Integer = 0 To Math.Min(v.Length, Items.Columns.Count) - 1
                                                 If v(i) <> "" Then r(i) = v(i)
                                             Next
                                             Items.Rows.Add(r)
                                         Next
                                         ImportItems(ItemClassID, Items)
                                     Catch ex As Exception
                                         e.Cancel = True
                                         f.lblMessage.Text = "引入失败：" & ex.Message
                                     End Try
                                 End Sub
            Dim Done As Boolean = (f.ShowDialog() = DialogResult.OK)
            f.Dispose()
            Return Done
        End Function

        ' The item card: one text field for each column; a changed field raises BasicItemPropChanged, 确定 saves.
        Public Sub BasicItemEdit(ByVal ItemClassID As String, ByVal ItemID As Object, Optional ByVal Grid As Object = Nothing, Optional ByVal Modal As Boolean = True)
            Dim Table As String = TableOf(ItemClassID)
            Dim Row As DataRow = Connection.GetSingleRow("Select * from " & Table & " Where FID=" & CInt(Val(ItemID)))
            If Row Is Nothing Then Exit Sub
            Dim f As New FieldsForm("资料卡片")
            f.Name = "frmBasicItemEdit"
            Dim Editor As New DataEditor(f)
            Dim Checks As New List(Of Action)
            For Each c As DataColumn In Row.Table.Columns
                ' (dates and flags shown as the database reads them back when saved)
                Dim v As Object = Row(c)
                Dim t As TextBox = f.AddField(c.ColumnName, c.ColumnName, If(TypeOf v Is Date, CDate(v).ToString("yyyy-MM-dd HH:mm:ss"), If(TypeOf v Is Boolean, If(CBool(v), "1", "0"), CStr(Easy.Win.EasyFC.IsNull(v, "")))))
                If c.ColumnName.ToUpper() = "FID" Then t.ReadOnly = True
                Dim Old As String = t.Text
                Dim Check As Action = Sub()
                                          If t.Text <> Old Then
                                              Old = t.Text
                                              m_Event.RaiseBasicItemPropChanged(Me, New EventHandler.BasicItemPropChangedEventArgs(ItemClassID, c.ColumnName, t.Text, Editor))
                                          End If
                                      End Sub
                Checks.Add(Check)
                AddHandler t.Validated, Sub() Check()
            Next
            AddHandler f.Accept, Sub(s As Object, e As System.ComponentModel.CancelEventArgs)
                                     ' a field edited and not left yet counts as changed when 确定 is pressed
                                     For Each Check As Action In Checks
                                         Check()
                                     Next
                                     Dim Sets As New List(Of String), Vals As New List(Of Object)
                                     For Each c As DataColumn In Row.Table.Columns
                                         If c.ColumnName.ToUpper() <> "FID" Then
                                             Dim v As String = f.Field(c.ColumnName).Text
                                             Vals.Add(If(v = "", DBNull.Value, CObj(v)))
                                             Sets.Add(c.ColumnName & "=@p" & Vals.Count)
                                         End If
                                     Next
                                     Try
                                         Connection.Execute("Update " & Table & " Set " & String.Join(",", Sets.ToArray()) & " Where FID=" & CInt(Val(ItemID)), Vals.ToArray())
                                         m_Event.RaiseBasicAfterSave(Me, New EventHandler.BasicSaveEventArgs(ItemClassID, CInt(Val(ItemID)), EventHandler.EditModeEnum.Modify))
                                     Catch ex As Exception
                                         e.Cancel = True
                                         f.lblMessage.Text = ex.Message
                                     End Try
                                 End Sub
            f.ShowDialog()
            f.Dispose()
        End Sub

        ' A selection window over Table's rows meeting Where; returns the chosen rows (Nothing when cancelled).
        Public Function BaseSelect(ByVal Table As String, ByVal Where As String, Optional ByVal CheckedWhere As String = "", Optional ByVal Multi As Boolean = True) As DataTable
            Dim t As DataTable = Connection.GetDataTable("Select * from " & Table & If(Where <> "", " Where " & Where, ""))
            Dim f As New FrameworkForm("选择")
            f.Name = "frmBaseSelect"
            t.Columns.Add("FSelected", GetType(Boolean)).SetOrdinal(0)
            Dim Checked As New List(Of Object)
            If CheckedWhere <> "" Then
                For Each r As DataRow In Connection.GetDataTable("Select FID from " & Table & " Where " & CheckedWhere).Rows
                    Checked.Add(r(0))
                Next
            End If
            For Each r As DataRow In t.Rows
                r("FSelected") = Checked.Contains(r("FID"))
            Next
            f.ShowTable(t)
            f.Grid.ReadOnly = False
            f.AddButton("cmdOK", "确定", Sub()
                                             f.Grid.EndEdit()
                                             f.DialogResult = DialogResult.OK
                                         End Sub)
            If f.ShowDialog() <> DialogResult.OK Then Return Nothing
            Dim Result As DataTable = t.Clone()
            For Each r As DataRow In t.Rows
                If CBool(r("FSelected")) Then Result.ImportRow(r)
            Next
            Result.Columns.Remove("FSelected")
            f.Dispose()
            Return Result
        End Function

        ' A single-choice window; returns the chosen row's FID, or 0.
        Public Function BaseSelectSingle(ByVal Table As String, ByVal Where As String, Optional ByVal OrderBy As String = "", Optional ByVal DefaultID As Integer = 0, Optional ByVal Owner As Object = Nothing, Optional ByVal b As Boolean = True, Optional ByVal Columns As String = "") As Integer
            Dim f As New FrameworkForm("选择")
            f.Name = "frmBaseSelectSingle"
            f.ShowTable(Connection.GetDataTable("Select * from " & Table & If(Where <> "", " Where " & Where, "") & If(OrderBy <> "", " Order by " & OrderBy, "")))
            f.AddButton("cmdOK", "确定", Sub() f.DialogResult = DialogResult.OK)
            Dim ID As Integer = 0
            If f.ShowDialog() = DialogResult.OK AndAlso f.Grid.CurrentRow IsNot Nothing Then ID = CInt(f.Grid.CurrentRow.Cells("FID").Value)
            f.Dispose()
            Return ID
        End Function
    End Class

    ' The item card's fields, as the events see them.
    Public Class DataEditor
        Private m_Form As FieldsForm
        Friend Sub New(ByVal Form As FieldsForm)
            m_Form = Form
        End Sub
        Public Property ItemValue(ByVal FieldName As String) As Object
            Get
                Return m_Form.Field(FieldName).Text
            End Get
            Set(ByVal Value As Object)
                m_Form.Field(FieldName).Text = CStr(Value)
            End Set
        End Property
    End Class

    ' The department tree of the payroll screens: nodes with a group key (FNodeKey).
    Public Class BasicNodeTreeView
        Inherits TreeView

        ' A node the caller added with Name "B0<item class>" and one empty child gets, when it first expands, the
        ' groups of that class's items (the departments, Base_Dept, of the signed-in database): Text FName,
        ' Name FNodeKey, each under the department whose key is the longest start of its own.
        Protected Overrides Sub OnBeforeExpand(ByVal e As TreeViewCancelEventArgs)
            Dim Node As TreeNode = e.Node
            If Node IsNot Nothing AndAlso Node.Name.StartsWith("B0") AndAlso Node.Nodes.Count = 1 AndAlso Node.Nodes(0).Text = "" Then
                Dim Cnn As Easy.Win.EasyDBConnection = New Easy.Win.EasyUser.EasyUser().Connection
                If Cnn IsNot Nothing Then
                    Node.Nodes.Clear()
                    Dim Added As New List(Of TreeNode)
                    For Each r As DataRow In Cnn.GetDataTable("Select FNodeKey,FName from Base_Dept Where FNodeKey<>'' Order by FNodeKey").Rows
                        Dim Key As String = CStr(r("FNodeKey"))
                        Dim Parent As TreeNode = Nothing
                        For Each a As TreeNode In Added
                            If Key.StartsWith(a.Name) AndAlso Key <> a.Name AndAlso (Parent Is Nothing OrElse a.Name.Length > Parent.Name.Length) Then Parent = a
                        Next
                        Dim n As TreeNode = If(Parent, Node).Nodes.Add(Key, CStr(Easy.Win.EasyFC.IsNull(r("FName"), "")))
                        Added.Add(n)
                    Next
                End If
            End If
            MyBase.OnBeforeExpand(e)
        End Sub
        ' The FNodeKey of the selected department node (its Name), "" for a node that is no department.
        Public ReadOnly Property SelectedGroupNodeKey As String
            Get
                If SelectedNode Is Nothing OrElse SelectedNode.Parent Is Nothing Then Return ""
                Return SelectedNode.Name
            End Get
        End Property
    End Class

    Public Class EventHandler
        Public Enum EditModeEnum
            Add = 0
            Modify = 1
        End Enum
        Public Class CommandClickEventArgs
            Inherits System.EventArgs
            Public CommandName As String
            Public UnDoDefault As Boolean
            Public Sub New(ByVal CommandName As String)
                Me.CommandName = CommandName
            End Sub
        End Class
        Public Class BasicDeleteEventArgs
            Inherits System.EventArgs
            Public ReadOnly ItemClassID As String
            Public ReadOnly ItemID As Integer
            Public ReadOnly LogicDelete As Boolean
            Public Cancel As Boolean
            Public Sub New(ByVal ItemClassID As String, ByVal ItemID As Integer, ByVal LogicDelete As Boolean)
                Me.ItemClassID = ItemClassID
                Me.ItemID = ItemID
                Me.LogicDelete = LogicDelete
            End Sub
        End Class
        Public Class AssistantUnDeleteEventArgs
            Inherits System.EventArgs
            Public ItemClassID As String
            Public ItemID As Integer
        End Class
        Public Class BasicSaveEventArgs
            Inherits System.EventArgs
            Public ReadOnly ItemClassID As String
            Public ReadOnly ItemID As Integer
            Public ReadOnly EditMode As EditModeEnum
            Public Sub New(ByVal ItemClassID As String, ByVal ItemID As Integer, ByVal EditMode As EditModeEnum)
                Me.ItemClassID = ItemClassID
                Me.ItemID = ItemID
                Me.EditMode = EditMode
            End Sub
        End Class
        Public Class OnImportBasicDataItemCompleteEventArgs
            Inherits System.EventArgs
            Public ReadOnly ItemClassID As String
            Public ReadOnly ItemID As Integer
            Public Sub New(ByVal ItemClassID As String, ByVal ItemID As Integer)
                Me.ItemClassID = ItemClassID
                Me.ItemID = ItemID
            End Sub
        End Class
        Public Class BasicItemPropChangedEventArgs
            Inherits System.EventArgs
            Public ReadOnly ItemClassID As String
            Public ReadOnly FieldName As String
            Public ReadOnly NewValue As Object
            Public ReadOnly DataEditor As DataEditor
            Public Sub New(ByVal ItemClassID As String, ByVal FieldName As String, ByVal NewValue As Object, ByVal DataEditor As DataEditor)
                Me.ItemClassID = ItemClassID
                Me.FieldName = FieldName
                Me.NewValue = NewValue
                Me.DataEditor = DataEditor
            End Sub
        End Class

        Public Event OnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event OnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
        Public Event BasicAfterDelete(ByVal sender As Object, ByVal e As BasicDeleteEventArgs)
        Public Event AssistantAfterUnDelete(ByVal sender As Object, ByVal e As AssistantUnDeleteEventArgs)
        Public Event BasicAfterSave(ByVal sender As Object, ByVal e As BasicSaveEventArgs)
        Public Event OnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As OnImportBasicDataItemCompleteEventArgs)
        Public Event BasicItemPropChanged(ByVal sender As Object, ByVal e As BasicItemPropChangedEventArgs)

        Friend Sub RaiseOnHelpClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnHelpClick(sender, e)
        End Sub
        Friend Sub RaiseOnAboutClick(ByVal sender As Object, ByVal e As CommandClickEventArgs)
            RaiseEvent OnAboutClick(sender, e)
        End Sub
        Friend Sub RaiseBasicAfterDelete(ByVal sender As Object, ByVal e As BasicDeleteEventArgs)
            RaiseEvent BasicAfterDelete(sender, e)
        End Sub
        Friend Sub RaiseBasicAfterSave(ByVal sender As Object, ByVal e As BasicSaveEventArgs)
            RaiseEvent BasicAfterSave(sender, e)
        End Sub
        Friend Sub RaiseOnImportBasicDataItemComplete(ByVal sender As Object, ByVal e As OnImportBasicDataItemCompleteEventArgs)
            RaiseEvent OnImportBasicDataItemComplete(sender, e)
        End Sub
        Friend Sub RaiseBasicItemPropChanged(ByVal sender As Object, ByVal e As BasicItemPropChangedEventArgs)
            RaiseEvent BasicItemPropChanged(sender, e)
        End Sub
    End Class
End Namespace
