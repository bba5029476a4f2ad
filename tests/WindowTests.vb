Imports LMHypKernelWrp9
Imports LMWebCreatorKernelRes9

Public Class WindowTests

    ''' <summary>The properties dialog, once it has filled itself on activation.</summary>
    Private Function Filled(ByVal f As Form) As Boolean
        Return TypeOf f Is FormGroup AndAlso UI.Find(Of TextBox)(f, "txtName").Text <> ""
    End Function

    <Fact>
    Public Sub DialogOkWritesNameVisibilityAndMembers()
        Dim group As OBJGrp = Nothing
        Page.Build(group, "Free1", "Mem1=Group1", "Other1=G2")
        Dim free() As String = Nothing, all() As String = Nothing
        UI.Failure = Nothing
        ' The step is registered before Modify, which blocks in its dialog; the step then runs
        ' inside that modal loop.
        UI.OnForm(AddressOf Filled,
            Sub(f)
                Dim list As LMCheckedListBox = UI.Find(Of LMCheckedListBox)(f, "lbElements")
                ' The default view lists the members first, then the objects of no group: {"Mem1",
                ' "Free1"}.
                free = UI.Rows(list)
                UI.Find(Of RadioButton)(f, "RadioShowAll").Checked = True
                all = UI.Rows(list)
                UI.Find(Of TextBox)(f, "txtName").Text = "Team"
                ' Validation commits the typed name; the test later expects the group to be named
                ' "Team".
                f.ValidateChildren()
                UI.Find(Of CheckBox)(f, "chkDisplayAppear").Checked = True
                ' SetItemChecked does not raise CheckedItemsChanged, so the warning about taking
                ' Other1 from G2 comes only when OK is pressed, and the answerer below is set up
                ' for that moment.
                list.SetItemChecked(UI.Row(list, "Other1  (G2)"), True)
                list.SetItemChecked(UI.Row(list, "Mem1"), False)
                UI.Answer("Warning", "Yes")
                UI.Find(Of Button)(f, "ButOk").PerformClick()
            End Sub)

        Assert.True(group.Modify())
        Assert.Null(UI.Failure)
        Assert.Equal({"Mem1", "Free1"}, free)
        Assert.Equal({"Other1  (G2)", "Mem1", "Free1"}, all)
        Assert.Equal("Team", group.ObjectName)
        Assert.True(group.m_objectwrp.IsInitialyVisible)
        ' Other1 has been moved in from G2 and Mem1 removed.
        Assert.Equal({"Other1"}, Page.Members(group))
    End Sub

    <Fact>
    Public Sub DialogRefusesBadNamesAndNoOrCancelWriteNoMembers()
        Dim group As OBJGrp = Nothing
        Page.Build(group, "Free1", "Mem1=Group1", "Other1=G2")
        ' Each entry in refused records whether one check was turned down; stayedOpen records
        ' whether OK with a "No" answer kept the dialog open.
        Dim errors As New List(Of String), refused As New List(Of Boolean), stayedOpen As Boolean
        UI.Failure = Nothing
        UI.OnForm(AddressOf Filled,
            Sub(f)
                Dim name As TextBox = UI.Find(Of TextBox)(f, "txtName")
                ' The unchanged name "Group1" must pass without an Error box; the answerer is
                ' disposed so that it cannot swallow a later box.
                Dim answering As Timer = UI.Answer("Error", "OK", errors)
                refused.Add(Not f.ValidateChildren())
                answering.Dispose()
                ' The bad names are an empty one, one that starts with a digit, and two that
                ' already exist on the page. Each must show one Error box and leave the group
                ' named Group1.
                For Each bad As String In {"", "1st", "Free1", "Page"}
                    UI.Answer("Error", "OK", errors)
                    name.Text = bad
                    refused.Add(Not f.ValidateChildren() AndAlso group.ObjectName = "Group1")
                Next
                UI.Answer("Error", "OK", errors)
                name.Focus()
                ' &H100 is WM_KEYDOWN. Pressing Enter while "Page" is still in the box must show
                ' an Error box and keep the dialog open.
                name.PreProcessMessage(Message.Create(name.Handle, &H100, New IntPtr(Keys.Enter), IntPtr.Zero))
                refused.Add(f.Visible AndAlso f.DialogResult = DialogResult.None)
                name.Text = "Good_1"
                ' A valid name passes, and it reaches the group at once: it is still there after
                ' Cancel.
                refused.Add(Not f.ValidateChildren())
                UI.Find(Of RadioButton)(f, "RadioShowAll").Checked = True
                Dim list As LMCheckedListBox = UI.Find(Of LMCheckedListBox)(f, "lbElements")
                list.SetItemChecked(UI.Row(list, "Other1  (G2)"), True)
                ' Answering No to the warning must keep the dialog open, and Cancel then closes
                ' it.
                UI.Answer("Warning", "No")
                UI.Find(Of Button)(f, "ButOk").PerformClick()
                stayedOpen = f.Visible AndAlso f.DialogResult = DialogResult.None
                UI.Find(Of Button)(f, "ButCancel").PerformClick()
            End Sub)

        Assert.False(group.Modify())
        Assert.Null(UI.Failure)
        ' There are five Error boxes: one for each of the four bad names and one for Enter; the
        ' first check showed none.
        Assert.Equal({"Error", "Error", "Error", "Error", "Error"}, errors)
        Assert.Equal({False, True, True, True, True, True, False}, refused)
        Assert.Equal("Good_1", group.ObjectName)
        Assert.True(stayedOpen)
        ' The name typed before Cancel is kept, but the membership stays {"Mem1"}.
        Assert.Equal({"Mem1"}, Page.Members(group))
    End Sub

    <Fact>
    Public Sub TabWritesEachUserChangeAfterAnUndoStep()
        Dim group As OBJGrp = Nothing
        Dim kernel As CLMKernel = Page.Build(group, "Free1", "Mem1=Group1", "Other1=G2")
        Dim sheet As TabPage = Page.ShowTab(group)
        Dim list As LMCheckedListBox = UI.Find(Of LMCheckedListBox)(sheet, "lbElements")
        ' The tab's default view has the same rows as the dialog's: members first, then free
        ' objects.
        Assert.Equal({"Mem1", "Free1"}, UI.Rows(list))
        Dim answering As Timer = UI.Answer("Error", "OK")
        ' The first control in the sheet is the group's TabGroup; validating it unchanged must
        ' show no Error box and record no undo step.
        Assert.True(CType(sheet.Controls(0), TabGroup).ValidateChildren())
        answering.Dispose()
        Assert.Empty(kernel.UndoSteps)

        ' A user-style tick; DoEvents runs the CheckedItemsChanged posted with BeginInvoke.
        list.SetItemCheckState(UI.Row(list, "Free1"), CheckState.Checked)
        Application.DoEvents()
        ' One "modify Group1" step is recorded, and the members are written at once in page order:
        ' Free1 was added before Mem1 in Page.Build.
        Assert.Equal({"modify Group1"}, kernel.UndoSteps)
        Assert.Equal({"Free1", "Mem1"}, Page.Members(group))

        ' The checkbox writes the visibility straight away, after a second undo step.
        UI.Find(Of CheckBox)(sheet, "chkDisplayAppear").Checked = True
        Assert.Equal(2, kernel.UndoSteps.Count)
        Assert.True(group.m_objectwrp.IsInitialyVisible)

        UI.Find(Of RadioButton)(sheet, "RadioShowAll").Checked = True
        UI.Answer("Warning", "No")
        ' The tick on Other1 is answered No, which must record no step, leave the members as they
        ' were and take the tick back off the list.
        list.SetItemCheckState(UI.Row(list, "Other1  (G2)"), CheckState.Checked)
        Application.DoEvents()
        Assert.Equal(2, kernel.UndoSteps.Count)
        Assert.Equal({"Free1", "Mem1"}, Page.Members(group))
        Assert.Equal({"Mem1", "Free1"}, UI.Checked(list))
        sheet.FindForm().Dispose()
    End Sub

End Class
