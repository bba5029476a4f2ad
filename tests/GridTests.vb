Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports LMHypKernelWrp9
Imports LMWebCreatorKernelRes9

Public Class GridTests

    ''' <summary>The grid's side of a drop-down editor: it shows the picker and lets a step act on it.</summary>
    Private Class GridEditing
        Implements ITypeDescriptorContext, IWindowsFormsEditorService
        ''' <summary>
        ''' The property object being edited, which is the grid's selected object.
        ''' </summary>
        Public Property Instance As Object Implements ITypeDescriptorContext.Instance
        ''' <summary>
        ''' The step to run on the dialog; it must be set before EditValue, because ShowDialog hands
        ''' it to UI.OnForm.
        ''' </summary>
        Public Act As Action(Of Form)

        Public Function ShowDialog(ByVal dialog As Form) As DialogResult Implements IWindowsFormsEditorService.ShowDialog
            ' The timer is started before ShowDialog because ShowDialog blocks until the form
            ' closes; the timer fires inside the modal loop and runs Act once the dialog is
            ' active.
            UI.OnForm(Function(f) f Is dialog, Act)
            Return dialog.ShowDialog()
        End Function

        Public Sub CloseDropDown() Implements IWindowsFormsEditorService.CloseDropDown
        End Sub

        ''' <summary>
        ''' Left empty, so a control passed here is never shown; the steps expect the picker, with
        ''' its OK and Cancel buttons, to come through ShowDialog.
        ''' </summary>
        Public Sub DropDownControl(ByVal control As Control) Implements IWindowsFormsEditorService.DropDownControl
        End Sub

        Public Function GetService(ByVal serviceType As Type) As Object Implements IServiceProvider.GetService
            ' Answers only for the editor service, so an editor that asks for
            ' IWindowsFormsEditorService gets this object; any other service gives Nothing.
            Return If(serviceType Is GetType(IWindowsFormsEditorService), Me, Nothing)
        End Function

        Public ReadOnly Property Container As IContainer Implements ITypeDescriptorContext.Container
        Public ReadOnly Property PropertyDescriptor As PropertyDescriptor Implements ITypeDescriptorContext.PropertyDescriptor

        Public Sub OnComponentChanged() Implements ITypeDescriptorContext.OnComponentChanged
        End Sub

        Public Function OnComponentChanging() As Boolean Implements ITypeDescriptorContext.OnComponentChanging
            Return True
        End Function
    End Class

    Private Function Labels(ByVal item As GridItem) As IEnumerable(Of String)
        ' Depth first: the item's own label, then the labels of all its children and their
        ' children, so categories and properties come out as one flat list.
        Return {item.Label}.Concat(item.GridItems.Cast(Of GridItem).SelectMany(AddressOf Labels))
    End Function

    <Fact>
    Public Sub GridHidesBasePropertiesAndPicksMembers()
        Dim group As OBJGrp = Nothing
        ' Free1 belongs to no group, Mem1 belongs to the new Group1, and Other1 belongs to another
        ' group, G2.
        Dim kernel As CLMKernel = Page.Build(group, "Free1", "Mem1=Group1", "Other1=G2")
        Dim host As New Form, grid As New PropertyGrid With {.Dock = DockStyle.Fill}
        host.Controls.Add(grid)
        Dim props As GroupPropertyClass = group.GetPropertyClass()
        props.m_propertygrid = grid
        grid.SelectedObject = props
        host.Show()
        ' Lets the shown grid create its handle and build its items before SelectedGridItem is
        ' read.
        Application.DoEvents()
        Dim root As GridItem = grid.SelectedGridItem
        ' Climbs from the selected property to the root, so Labels covers every category.
        While root.Parent IsNot Nothing
            root = root.Parent
        End While
        Dim shown As String() = Labels(root).ToArray()
        Assert.Contains("Elements", shown)
        ' These are all the properties of ClassBasePropertiesObject; none of them may appear for a
        ' group.
        For Each hidden As String In {"Maximize", "X", "Y", "Width", "Height", "Delai_App", "Delai_DisApp", "Effect", "Link", "ToolTip", "RollOver", "Event_Action"}
            Assert.DoesNotContain(hidden, shown)
        Next

        Dim editing As New GridEditing With {.Instance = props}
        Dim editor As UITypeEditor = TypeDescriptor.GetProperties(props)("Elements").GetEditor(GetType(UITypeEditor))
        Assert.Equal(UITypeEditorEditStyle.DropDown, editor.GetEditStyle(editing))
        ' Failure is shared module state; it is reset so that a failure left by an earlier test
        ' cannot fail this one.
        UI.Failure = Nothing
        ' Ticks Free1 and then cancels, so the membership must stay {"Mem1"}.
        editing.Act = Sub(f)
                          Dim list As LMCheckedListBox = UI.Find(Of LMCheckedListBox)(f, "lbElements")
                          list.SetItemChecked(UI.Row(list, "Free1"), True)
                          UI.Find(Of Button)(f, "ButCancel").PerformClick()
                      End Sub
        editor.EditValue(editing, editing, props.Elements)
        Assert.Equal({"Mem1"}, Page.Members(group))
        ' Swaps the members: Free1 is ticked, Mem1 is unticked, and OK is pressed.
        editing.Act = Sub(f)
                          Dim list As LMCheckedListBox = UI.Find(Of LMCheckedListBox)(f, "lbElements")
                          list.SetItemChecked(UI.Row(list, "Free1"), True)
                          list.SetItemChecked(UI.Row(list, "Mem1"), False)
                          UI.Find(Of Button)(f, "ButOk").PerformClick()
                      End Sub
        ' The result is assigned back, as the grid does after an edit.
        props.Elements = editor.EditValue(editing, editing, props.Elements)
        Assert.Null(UI.Failure)
        Assert.Equal({"Free1"}, Page.Members(group))
        Assert.Equal("Free1", props.Elements)
        ' The grid path leaves exactly one "mark" step and no "modify Group1" step, unlike a tick
        ' on the tab.
        Assert.Equal({"mark"}, kernel.UndoSteps)
        host.Dispose()
    End Sub

    <Fact>
    Public Sub TabSwitchesViewsWithoutAskingAndKeepsTheTicks()
        Dim group As OBJGrp = Nothing
        Page.Build(group, "Free1", "Mem1=Group1", "Other1=G2")
        Dim sheet As TabPage = Page.ShowTab(group)
        Dim list As LMCheckedListBox = UI.Find(Of LMCheckedListBox)(sheet, "lbElements")
        ' Show-all also lists objects of other groups, with the group name in the row, as in
        ' "Other1  (G2)".
        UI.Find(Of RadioButton)(sheet, "RadioShowAll").Checked = True
        Dim asked As New List(Of String)
        UI.Answer("Warning", "Yes", asked)
        ' SetItemCheckState is not shadowed the way SetItemChecked is, so it counts as a user
        ' tick: CheckedItemsChanged is posted with BeginInvoke, and DoEvents lets it run and raise
        ' the warning.
        list.SetItemCheckState(UI.Row(list, "Other1  (G2)"), CheckState.Checked)
        Application.DoEvents()
        Assert.Equal({"Warning"}, asked)

        ' The "No" answerer is kept so it can be disposed; switching the view must not show any
        ' box.
        Dim answering As Timer = UI.Answer("Warning", "No", asked)
        UI.Find(Of RadioButton)(sheet, "RadioShowNotUse").Checked = True
        ' Disposing the timer stops a pending "No" from answering a box in a later step.
        answering.Dispose()
        Assert.Equal({"Warning"}, asked)
        ' The ticks survive the view switch. Other1, accepted with Yes, now appears under its
        ' plain name next to Mem1.
        Assert.Equal({"Other1", "Mem1"}, UI.Checked(list))
        sheet.FindForm().Dispose()
    End Sub

End Class
