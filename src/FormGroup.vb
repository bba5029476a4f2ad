' Dialog that edits a group object: its name, whether it is initially visible, and which kernel
' objects belong to it. The constructor reads the application language from the kernel and builds
' the controls. The first activation fills the fields from the wrapper and checks RadioShowNotUse;
' when that changes the button's state, its handler lists and checks candidate objects. Switching
' radio buttons saves the checked names into a shared array before the list is rebuilt and
' re-checked from it. OK writes that array and the visibility flag back to the wrapper, while a
' name is written back as soon as it passes validation.
Imports LMHypKernelWrp9
Imports LMWebCreatorKernelRes9

Public Class FormGroup

    'LMGROUP
    Inherits System.Windows.Forms.Form

    ' declare objet principal et kernel
    Public m_objwrp As CLMObject
    Public m_group As OBJGrp
    Public m_kernel As CLMKernel
	Public lang as string
    Public slang as string
	
    ''' <summary>
    ''' Member names shared by the handlers: loaded from the wrapper, rebuilt by SaveObjectList,
    ''' used to re-check items after each refresh and written back on OK.
    ''' </summary>
    Dim m_ListSelectedNames() As String
    Dim m_title As String
    ''' <summary>
    ''' Activated fires whenever the form regains focus, so this flag limits filling the form to the
    ''' first time.
    ''' </summary>
    Dim m_blnInitDone As Boolean = False
    ''' <summary>
    ''' Bitmap handles from GetListObjectNameFull, indexed in step with the object name array.
    ''' </summary>
    Private m_hbitmaps() As Int32
    'res
    Dim m_ResMan As Resources.ResourceManager


    Public Sub New(ByVal objmanage As OBJGrp, ByVal obj As CLMObject)
        MyBase.New()

        m_ResMan = New Resources.ResourceManager("LMGrp.strings", Me.GetType().Assembly)

        m_group = objmanage
        m_objwrp = obj
        Dim langs() as String
        m_objwrp.GetKernel(m_kernel)
        m_kernel.GetAppliactionLanguage(LANG)
        ' The language must look like "fr-FR", giving lang "fr" and slang "FR"; with no hyphen,
        ' langs(1) does not exist and the constructor throws.
        langs=lang.split("-")
		lang=langs(0)
		slang = langs(1)
		
        InitializeComponent()
        ' Set after InitializeComponent, which creates the list box.
        lbElements.m_kernel = m_kernel

        VBHelpers.LMInitControls(Me.Controls, m_kernel)

    End Sub


    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click

        ' if can not save given wf name do not quit (e.g. in case of already existing name)
        If Not SaveObjectList(True) Then
            Exit Sub
        End If

        ' Reached only when the selection was accepted.
        m_objwrp.IsInitialyVisible = chkDisplayAppear.Checked
        m_objwrp.GroupSetListObjects(m_ListSelectedNames)

        Me.DialogResult = DialogResult.OK
    End Sub

    ' return true if can be save i.e. no confict named or user decided
    '   to use existing core.workflow object
    Private Function SaveObjectList(ByVal warnOtherGroup As Boolean) As Boolean

        ' get object names propertie of the list box
        If lbElements.Items.Count > 0 Then
            Dim fromOtherGroup As Boolean = False

            ' get object names of the list box
            m_ListSelectedNames = Nothing
            ' With no checked items, the bound is -1 and the array ends up empty.
            ReDim Preserve m_ListSelectedNames(lbElements.CheckedItemsCount - 1)
            Dim ii As Int32
            For ii = 0 To lbElements.CheckedItemsCount - 1
                ' Checked items are read last to first, so checked A, B, C are stored as {C, B,
                ' A}.
                Dim tmpName As String = lbElements.GetCheckedItem(lbElements.CheckedItemsCount - 1 - ii)
                ' quick decode 
                If tmpName.IndexOf("  (") <> -1 And (tmpName.EndsWith(")")) Then
                    tmpName = tmpName.Substring(0, tmpName.IndexOf("  ("))
                    fromOtherGroup = True
                End If
                m_ListSelectedNames(ii) = tmpName
            Next


            ' list alert selection
            If fromOtherGroup And warnOtherGroup Then
                Dim result As Int32 = MsgBox(m_ResMan.GetString("RES_OBJ_FROM_OTHER_GROUP"), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo, m_ResMan.GetString("RES_WARNING"))

                ' NO
                If result = MsgBoxResult.No Then
                    ' The array is already overwritten here, but OK stops and the dialog stays
                    ' open.
                    Return False
                End If
            End If
        End If

        ' An empty list box leaves the array untouched, so names loaded from the wrapper survive.
        Return True

    End Function

    Protected Overrides Sub OnActivated(ByVal e As System.EventArgs)
        If m_blnInitDone Then Exit Sub

        ' set title
        m_title = Me.Text
        ' m_title keeps the designer text, so each SetTitle call rebuilds from it instead of
        ' stacking suffixes.
        SetTitle()

        ' load kernel
        m_objwrp.GetKernel(m_kernel)

        ' general
        FillGeneralTab()

        ' group
        FillGroupTab()

        m_blnInitDone = True
    End Sub


    Private Sub FillGeneralTab()
        Dim defH, defW As Integer
        m_group.GetDefaultWH(defW, defH)
        Dim defX, defY As Long
        m_kernel.GetDefaultPosition(defX, defY, defW, defH)
    End Sub

    Private Sub FillGroupTab()

        txtName.Text = m_group.ObjectName
        chkDisplayAppear.Checked = m_objwrp.IsInitialyVisible

        m_objwrp.GroupGetListObjects(m_ListSelectedNames)

        ' The shared array already holds the saved names when this selection triggers the refresh.
        RadioShowNotUse.Checked = True 'radio switch

    End Sub

    Private Sub SetTitle()
        Me.Text = m_title & " (" & m_group.ObjectName & ")"
    End Sub

    Private Sub txtName_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtName.Validating

        ' Nothing is checked until the kernel is known.
        If m_kernel Is Nothing Then Exit Sub

        Dim vbh As New VBHelpers

        If txtName.Text = "" Then
            MsgBox(m_ResMan.GetString("RES_EMPTY_NAME"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            e.Cancel = True
        ElseIf Not vbh.IsObjectNameValid(m_kernel, txtName.Text) Then
            MsgBox(m_ResMan.GetString("RES_BAD_JAVASCRIPT_NAME"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            e.Cancel = True
        ElseIf txtName.Text <> m_objwrp.objectname And (m_kernel.IsObjectNameExist(txtName.Text) = True Or txtName.Text = "Page") Then
            MsgBox(m_ResMan.GetString("RES_BAD_NAME_EXISTS"), MsgBoxStyle.Exclamation, m_ResMan.GetString("RES_ERROR"))
            e.Cancel = True
        Else
            m_objwrp.objectname = txtName.Text
            SetTitle()
        End If
    End Sub

    Private Sub RadioShowAll_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioShowAll.CheckedChanged

        ' must save actual list
        If lbElements.Items.Count > 0 And RadioShowAll.Checked = False Then
            SaveObjectList(False)
        End If

        If RadioShowAll.Checked = True Then
            RefreshElementList(True)
            SelectItemsFromList(m_ListSelectedNames)
        End If
    End Sub

    Private Sub RadioShowNotUse_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RadioShowNotUse.CheckedChanged

        If lbElements.Items.Count > 0 And RadioShowNotUse.Checked = False Then
            SaveObjectList(False)
        End If

        If RadioShowNotUse.Checked = True Then
            RefreshElementList(False)
            SelectItemsFromList(m_ListSelectedNames)
        End If
    End Sub


    Public Sub RefreshElementList(ByVal showAll As Boolean)
        lbElements.ItemsClear()

        Dim info As String
        Dim bitmapSize As Int32 = lbElements.ItemHeight - 2
        Dim listID() As Integer
        Dim listTypes() As Integer
        Dim idx As Integer
        Dim objliste() As String
        Dim groupnames() As String
        Dim mObjWrap As CLMObject


        ' get list of objects
        m_kernel.GetListObjectNameFull(objliste, listID, listTypes, m_hbitmaps, bitmapSize, bitmapSize)

        m_objwrp.GroupGetListObjects(groupnames)

        lbElements.BeginUpdate()
        ' Names are walked from the last down to index 1, so the entry at index 0 is never listed.
        For idx = UBound(objliste) To 1 Step -1
            info = ""
            m_kernel.GetObjectFromName(objliste(idx), mObjWrap)
            If Not mObjWrap Is Nothing Then info = mObjWrap.Info

            ' Groups are excluded; objects with no group or this group are listed plainly, and
            ' others appear with their group suffix only when showAll is set.
            If Not mObjWrap Is Nothing AndAlso Not mObjWrap.IsGroup Then

                If mObjWrap.GroupName = "" Then
                    lbElements.Add(objliste(idx), info, False, m_hbitmaps(idx))

                ElseIf mObjWrap.GroupName = m_group.ObjectName Then
                    lbElements.Add(objliste(idx), info, False, m_hbitmaps(idx))

                ElseIf showAll Then
                    lbElements.Add(objliste(idx) & "  (" & mObjWrap.GroupName & ")", info, False, m_hbitmaps(idx))
                End If

            End If
        Next
        lbElements.EndUpdate()

    End Sub

    Public Sub SelectItemsFromList(ByRef list() As String)
        Dim i As Int32
        Dim j As Int32

        lbElements.BeginUpdate()
        If Not list Is Nothing Then
            ' Every saved name is compared against every item's bare name, so an item is checked
            ' whether or not it carries a group suffix.
            For i = 0 To UBound(list)
                For j = 0 To lbElements.Items.Count - 1
                    Dim tmpName As String = lbElements.GetNameItem(j)
                    ' quick decode
                    If tmpName.IndexOf("  (") <> -1 And (tmpName.EndsWith(")")) Then tmpName = tmpName.Substring(0, tmpName.IndexOf("  ("))
                    If list(i) = tmpName Then lbElements.SetItemChecked(j, True)
                Next
            Next
        End If

        lbElements.EndUpdate()
    End Sub

    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        ' Returning True marks the key as handled so the base form does not act on it as well.
        If keyData = Keys.Escape Then
            Me.DialogResult = DialogResult.Cancel
            Return True
        ElseIf keyData = Keys.Enter Then
            ' Moving focus first raises txtName's Validating; a refused name keeps the focus, and
            ' the OK logic runs only once the focus has moved.
            If ButOk.Focus() Then ButOk_Click(Nothing, Nothing)
            Return True
        Else
            Return MyBase.ProcessDialogKey(keyData)
        End If
    End Function

End Class
