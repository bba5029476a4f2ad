' Edits one group object: its name, its initial visibility, and which non-group objects belong to
' it. Init fills the controls once, and m_blnInitDone keeps the handlers from changing the object
' before then. The two radio buttons rebuild the checklist either with free objects and this
' group's members only, or with every object, marking members of other groups with a "
' (groupname)" suffix. Each tick change runs SaveObjectList, which rebuilds m_ListSelectedNames,
' and ElementsCheckChanged then either writes that list to the group behind an undo entry or
' reloads the stored members. RefreshElementList, SelectItemsFromList and SaveObjectList all rely
' on that suffix format.
Imports LMWebCreatorKernelRes9
Imports LMHypKernelWrp9

Public Class TabGroup
    Inherits System.Windows.Forms.UserControl
    
    Public m_objwrp As CLMObject

    Public m_group As OBJGrp
    Public m_kernel As CLMKernel

    ''' <summary>
    ''' Member names of the group, loaded from the object and rebuilt from the ticks; it may be
    ''' Nothing until first loaded.
    ''' </summary>
    Private m_ListSelectedNames As String()

    Public lang As String
    Public slang As String

    ''' <summary>
    ''' Stays False until FillGroupTab has set the controls, so those settings are not written back
    ''' or pushed to undo.
    ''' </summary>
    Private m_blnInitDone As Boolean = False

    ''' <summary>
    ''' Bitmap handles filled by GetListObjectNameFull, indexed in step with the object names it
    ''' returns.
    ''' </summary>
    Private m_hbitmaps() As Integer
    Private m_ResMan As New System.Resources.ResourceManager("LMGrp.strings", Me.GetType().Assembly)

    Public Sub New(ByVal objmanage As OBJGrp, ByVal obj As CLMObject)

        Dim splang As String()

        m_group = objmanage
        m_objwrp = obj

        m_objwrp.GetKernel(m_kernel)
        Dim str As String
        m_kernel.GetAppliactionLanguage(str)
        ' The language is split on a hyphen, e.g. "fr-FR" gives lang "fr" and slang "FR"; a value
        ' with no hyphen has no splang(1).
        splang = str.Split("-"c)
        lang = splang(0)
        slang = splang(1)

        ' Cet appel est requis par le Concepteur Windows Form.
        InitializeComponent()

        lbElements.m_kernel = m_kernel

        'initialize the language mode according lang
        Call VBHelpers.LMInitControls(Me.Controls, m_kernel)

        ' The handler is attached after InitializeComponent, so designer setup raises no tick
        ' events through it.
        AddHandler lbElements.CheckedItemsChanged, AddressOf ElementsCheckChanged
    End Sub

    Public Sub Init()

        ' Later calls do nothing, so the controls are filled only once.
        If m_blnInitDone Then
            Exit Sub
        End If

        m_objwrp.GetKernel(m_kernel)

        FillGroupTab()

        m_blnInitDone = True

    End Sub

    Private Sub FillGroupTab()

        txtName.Text = m_group.ObjectName
        chkDisplayAppear.Checked = m_objwrp.IsInitialyVisible
        ' Stored members are loaded before the radio is set, so that the radio's handler, when it
        ' fires, ticks them.
        m_objwrp.GroupGetListObjects(m_ListSelectedNames)

        'select shownotuse...
        RadioShowNotUse.Checked = True

    End Sub

    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating

        Dim vbregwrp As VBHelpers

        'first check if it is initialized
        If m_kernel Is Nothing Then
            ' Without a kernel, no check runs and the name is not written back.
            Exit Sub
        End If

        'controls
        vbregwrp = New VBHelpers

        If (txtName.Text = "") Then
            MsgBox(m_ResMan.GetString("RES_EMPTY_NAME"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            e.Cancel = True
        ElseIf vbregwrp.IsObjectNameValid(m_kernel, txtName.Text) = False Then
            MsgBox(m_ResMan.GetString("RES_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            e.Cancel = True
        ElseIf txtName.Text <> m_objwrp.objectname And (m_kernel.IsObjectNameExist(txtName.Text) = True Or txtName.Text = "Page") Then
            MsgBox(m_ResMan.GetString("RES_BAD_NAME_EXISTS"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            e.Cancel = True
        Else
            m_objwrp.objectname = txtName.Text
        End If

    End Sub

    Private Sub RadioShowAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioShowAll.CheckedChanged

        'save
        If lbElements.Items.Count > 0 And Not RadioShowAll.Checked Then
            ' Leaving a view saves the current ticks silently, so they survive the list rebuild
            ' done for the other view.
            SaveObjectList(False)
        End If

        'show
        If RadioShowAll.Checked = True Then
            ' True also lists objects owned by other groups, with the suffix.
            RefreshElementList(True)
            SelectItemsFromList(m_ListSelectedNames)
        End If

    End Sub

    Private Sub RadioShowNotUse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioShowNotUse.CheckedChanged

        If lbElements.Items.Count > 0 And Not RadioShowNotUse.Checked Then
            SaveObjectList(False)
        End If

        'show
        If RadioShowNotUse.Checked = True Then
            RefreshElementList(False)
            SelectItemsFromList(m_ListSelectedNames)
        End If

    End Sub

    Public Sub RefreshElementList(ByVal showAll As Boolean)

        Dim listID As Integer()
        Dim listTypes As Integer()
        Dim h As Integer

        Dim objstr As String
        Dim obj As CLMObject

        Dim groupnames As String()
        Dim objectnames As String()

        Dim j As Integer

        'empty the listbox
        lbElements.ItemsClear()

        'fill the bitmap handles
        h = lbElements.ItemHeight - 2
        ' The icon size follows the row height, e.g. an ItemHeight of 18 gives 16 by 16 bitmaps.
        m_kernel.GetListObjectNameFull(objectnames, listID, listTypes, m_hbitmaps, h, h)

        'fill the list objectnames
        m_objwrp.GroupGetListObjects(groupnames)

        'fill elements listbox
        lbElements.BeginUpdate()

        ' Walks the names from last to index 1, so index 0 is never listed.
        For j = UBound(objectnames) To 1 Step -1
            'get the object
            objstr = ""

            m_kernel.GetObjectFromName(objectnames(j), obj)

            If Not obj Is Nothing Then
                objstr = obj.Info
            End If

            ' Names that resolve to no object, and group objects themselves, are left out.
            If Not obj Is Nothing AndAlso obj.IsGroup = False Then
                If obj.GroupName = "" Then
                    lbElements.Add(objectnames(j), objstr, False, m_hbitmaps(j))
                ElseIf obj.GroupName = m_group.ObjectName Then
                    lbElements.Add(objectnames(j), objstr, False, m_hbitmaps(j))

                ElseIf showAll Then
                    ' Shown as e.g. "Button1  (Group2)", which later code cuts back to "Button1".
                    lbElements.Add(objectnames(j) & "  (" & obj.GroupName & ")", objstr, False, m_hbitmaps(j))
                End If
            End If
        Next

        lbElements.EndUpdate()


    End Sub

    Public Sub SelectItemsFromList(ByVal list As String())

        Dim i As Integer, j As Integer

        Dim s As String

        lbElements.BeginUpdate()

        If Not list Is Nothing Then
            For j = 0 To UBound(list)

                For i = 0 To lbElements.Items.Count - 1

                    s = lbElements.GetNameItem(i)

                    ' Strips the other-group suffix so the bare name can match the stored list.
                    If s.IndexOf("  (") <> -1 And s.EndsWith(")") Then
                        s = s.Substring(0, s.IndexOf("  ("))
                    End If
                    If list(j) = s Then
                        lbElements.SetItemChecked(i, True)
                    End If

                Next

            Next
        End If

        lbElements.EndUpdate()

    End Sub

    Private Sub chkDisplayAppear_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDisplayAppear.CheckedChanged

        'If the class is not initialized fully then leave
        If Not m_blnInitDone Then
            Exit Sub
        End If

        ' The undo entry is pushed before the change, so undoing restores the earlier visibility.
        m_kernel.PushUndoModifyObject(m_objwrp, False)
        m_objwrp.IsInitialyVisible = chkDisplayAppear.Checked

    End Sub

    Private Sub ElementsCheckChanged()

        'sutable actions when the selection changed
        'If the class is not initialized fully then leave

        If Not m_blnInitDone Then
            Exit Sub
        End If

        ' True means the ticks were accepted, possibly after the user confirmed taking objects
        ' from another group.
        If SaveObjectList(True) Then
            m_kernel.PushUndoModifyObject(m_objwrp, False)
            m_objwrp.GroupSetListObjects(m_ListSelectedNames)
        Else
            ' On No, the members stay as stored and the rejected tick is cleared.
            m_objwrp.GroupGetListObjects(m_ListSelectedNames)
            ' The list is rebuilt from the stored members in the current view, which clears the
            ' rejected tick.
            RefreshElementList(RadioShowAll.Checked)
            SelectItemsFromList(m_ListSelectedNames)
        End If

    End Sub

    Private Function SaveObjectList(ByVal warnOtherGroup As Boolean) As Boolean

        Dim s As String, i As Integer, blnWarnGroup As Boolean = False

        If lbElements.Items.Count > 0 Then
            ' With nothing ticked this gives an empty array; with an empty list box the old names
            ' are kept and True is returned.
            ReDim m_ListSelectedNames(lbElements.CheckedItemsCount - 1)
            blnWarnGroup = False

            For i = 0 To lbElements.CheckedItemsCount - 1
                ' Checked items are read from last to first, so the array is in reverse checked
                ' order.
                s = lbElements.GetCheckedItem(lbElements.CheckedItemsCount - 1 - i)
                If s.IndexOf("  (") <> -1 And s.EndsWith(")") Then
                    s = s.Substring(0, s.IndexOf("  ("))
                    ' Any suffixed name means an object is being taken from another group.
                    blnWarnGroup = True
                End If
                m_ListSelectedNames(i) = s
            Next

            ' Only tick changes ask; radio switches pass False and never warn.
            If blnWarnGroup = True And warnOtherGroup Then
                Select Case MsgBox(m_ResMan.GetString("RES_OBJ_FROM_OTHER_GROUP"), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo, m_ResMan.GetString("RES_WARNING"))
                    Case MsgBoxResult.No
                        ' m_ListSelectedNames already holds the new selection here;
                        ' ElementsCheckChanged reads the stored members back.
                        Return False
                End Select
            End If

        End If
        ' Reached on Yes, with no warning, or with an empty list.
        Return True

    End Function

End Class
