' Supplies the property-grid drop-down that edits a group's member list. The editor builds a
' UCGroup from the group's OBJGrp, positions it against the grid, and shows it until it is closed.
Imports System.Drawing.Design
Imports System.ComponentModel
Imports LMHypKernelWrp9
Imports LMWebCreatorKernelRes9
Public Class CElementsEditor
    Inherits UITypeEditor

    Public Overrides Function GetEditStyle(ByVal context As System.ComponentModel.ITypeDescriptorContext) As System.Drawing.Design.UITypeEditorEditStyle
        ' When several objects are selected, the grid passes an array as the instance. Returning
        ' None hides the button, so EditValue never receives the array.
        If TypeOf context.Instance Is Array Then
            Return UITypeEditorEditStyle.None
        End If
        Return UITypeEditorEditStyle.DropDown
    End Function

    Public Overrides Function EditValue(ByVal context As System.ComponentModel.ITypeDescriptorContext, ByVal provider As System.IServiceProvider, ByVal value As Object) As Object
        Dim service As System.Windows.Forms.Design.IWindowsFormsEditorService = CType(provider.GetService(GetType(System.Windows.Forms.Design.IWindowsFormsEditorService)), System.Windows.Forms.Design.IWindowsFormsEditorService)
        ' The instance must be a GroupPropertyClass, or the cast in the UCGroup line below throws.
        Dim propertyClass As ClassBasePropertiesObject = CType(context.Instance, ClassBasePropertiesObject)
        Dim listobj As String()

        propertyClass.m_object.GroupGetListObjects(listobj)

        Dim listbox As New UCGroup(service, CType(propertyClass, GroupPropertyClass).m_group)

        Dim pos As New PositionDlgInPropertygrid()
        ' Placement is computed before ShowDialog, which blocks until the control closes; the
        ' control is disposed only after that.
        pos.Position(propertyClass.m_propertygrid, listbox)
        service.ShowDialog(listbox)
        listbox.Dispose()

        Return "banane"
    End Function
End Class
