''' <summary>
''' A drop-down editor that lets the user choose which kernel objects belong to a group: the
''' constructor loads the group's current members into m_ListSelectedNames, the radio handlers
''' rebuild the checklist through RefreshElementList and re-check members through
''' SelectItemsFromList, and OK writes the checked names back with GroupSetListObjects.
''' m_ListSelectedNames is the shared state: SaveObjectList refreshes it from the checklist before
''' each rebuild, so checks survive switching between the two views. Names of objects in other
''' groups carry a "  (group)" suffix in the list, which is stripped again before names are compared
''' or saved.
''' </summary>
Public Class UCGroup
    Private m_group As OBJGrp
    Private m_kernel As LMHypKernelWrp9.CLMKernel
    Public m_ListSelectedNames() As String
    Private m_hbitmaps() As Integer
    Private m_ResMan As New System.Resources.ResourceManager("LMGrp.strings", Me.GetType.Assembly)
    Public m_service As System.Windows.Forms.Design.IWindowsFormsEditorService

    Public Sub New(ByVal service As System.Windows.Forms.Design.IWindowsFormsEditorService, ByVal group As OBJGrp)
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        m_service = service
        m_group = group
        m_group.m_objectwrp.GetKernel(m_kernel)
        lbElements.m_kernel = m_kernel
        m_group.m_objectwrp.GroupGetListObjects(m_ListSelectedNames)
        ' m_kernel and m_ListSelectedNames must already be set here, because if this changes the
        ' radio's state its CheckedChanged handler builds the list and checks the current members.
        RadioShowNotUse.Checked = True

        LMWebCreatorKernelRes9.VBHelpers.LMInitControls(Me.Controls, m_kernel)

    End Sub

    Private Sub ButOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButOk.Click
        ' A False result means the user answered No to the other-group warning, so the editor
        ' stays open and nothing is written.
        If SaveObjectList(True) = False Then Exit Sub
        m_kernel.UndoPropertyMarkBegin(False)
        m_group.m_objectwrp.GroupSetListObjects(m_ListSelectedNames)
        DialogResult = DialogResult.OK
        m_service.CloseDropDown()
    End Sub
    Private Sub ButCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButCancel.Click
        DialogResult = DialogResult.Cancel
        m_service.CloseDropDown()
    End Sub

    ' Se warnOtherGroup è a True avvisa se si sta prendendo un oggetto di un'altra modello
    Private Function SaveObjectList(ByVal warnOtherGroup As Boolean) As Boolean

        ' With an empty list the names loaded in the constructor or by an earlier save are kept
        ' unchanged.
        If lbElements.Items.Count <= 0 Then Return True

        Dim other As Boolean = False
        Dim s As String
        Dim result As Integer

        Erase m_ListSelectedNames
        ' With no checked items the upper bound is -1, which gives an empty array.
        ReDim Preserve m_ListSelectedNames(lbElements.CheckedItemsCount - 1)
        For i As Integer = 0 To lbElements.CheckedItemsCount - 1
            ' Items are read from the last checked one back, so checked A, B, C are stored as C,
            ' B, A.
            s = lbElements.GetCheckedItem(lbElements.CheckedItemsCount - 1 - i)
            If s.IndexOf("  (") <> -1 And s.EndsWith(")") Then
                ' "Box1  (G2)" becomes "Box1", and the flag records that an object is taken from
                ' another group.
                s = s.Substring(0, s.IndexOf("  ("))
                other = True
            End If
            m_ListSelectedNames(i) = s
        Next
        If other = True And warnOtherGroup Then
            result = MsgBox(m_ResMan.GetString("RES_OBJ_FROM_OTHER_GROUP"), MsgBoxStyle.YesNo Or MsgBoxStyle.Critical Or MsgBoxStyle.Question, m_ResMan.GetString("RES_WARNING"))
            If result = vbNo Then
                Return False
            End If
        End If
        Return True

    End Function

    Private Sub RadioShowAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioShowAll.CheckedChanged
        If lbElements.Items.Count > 0 And RadioShowAll.Checked = False Then
            ' Saving when this radio loses its check keeps the user's ticks, since the list is
            ' cleared on the next rebuild.
            SaveObjectList(False)
        End If
        If RadioShowAll.Checked = True Then
            RefreshElementList(True)
            SelectItemsFromList(m_ListSelectedNames)
        End If
    End Sub

    Private Sub RadioShowNotUse_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioShowNotUse.CheckedChanged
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
        Dim listID() As Integer
        Dim listTypes() As Integer
        Dim names() As String
        Dim i As Integer
        Dim info As String
        Dim sobj As LMHypKernelWrp9.CLMObject

        Dim bitmapGrandezza As Integer = lbElements.ItemHeight - 2
        m_kernel.GetListObjectNameFull(names, listID, listTypes, m_hbitmaps, bitmapGrandezza, bitmapGrandezza)

        lbElements.BeginUpdate()
        ' Names are walked from the last index down to 1, and m_hbitmaps is indexed in step with
        ' names.
        For i = UBound(names) To 1 Step -1
            info = ""
            m_kernel.GetObjectFromName(names(i), sobj)
            If Not IsNothing(sobj) Then info = sobj.Info
            ' Group objects are never listed, and objects in other groups appear only when showAll
            ' is True.
            If Not IsNothing(sobj) AndAlso Not sobj.IsGroup Then
                If sobj.GroupName = "" Then
                    lbElements.Add(names(i), info, False, m_hbitmaps(i))
                ElseIf sobj.GroupName = m_group.ObjectName Then
                    lbElements.Add(names(i), info, False, m_hbitmaps(i))
                ElseIf showAll Then
                    ' For object "Box1" in group "G2" the item reads "Box1  (G2)".
                    lbElements.Add(names(i) & "  (" & sobj.GroupName & ")", info, False, m_hbitmaps(i))
                End If
            End If
        Next i
        lbElements.EndUpdate()

    End Sub
    Public Sub SelectItemsFromList(ByRef list() As String)
        If IsNothing(list) Then Exit Sub
        For i As Integer = 0 To UBound(list)
            For k As Integer = 0 To lbElements.Items.Count - 1
                Dim strElement As String = lbElements.GetNameItem(k)
                ' Stripping the suffix lets a saved plain name match its annotated item, and every
                ' matching item is checked.
                If strElement.IndexOf("  (") <> -1 And strElement.EndsWith(")") Then strElement = strElement.Substring(0, strElement.IndexOf("  ("))
                If list(i) = strElement Then
                    lbElements.SetItemChecked(k, True)
                End If
            Next
        Next
    End Sub
End Class
