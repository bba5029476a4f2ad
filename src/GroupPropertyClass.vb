' Property-grid object for a group element. It hides inherited layout, timing, link and event
' properties by shadowing each one with a read-only, non-browsable property that returns the base
' value. It also adds an Elements property, whose text lists the group's members and whose button
' opens CElementsEditor. The constructor stores the OBJGrp that the editor later hands to UCGroup.
Imports System.ComponentModel
Imports LMHypKernelWrp9
Imports KernelManageObject
Imports KernFileIO
Imports LMWebCreatorKernelRes9

Public Class GroupPropertyClass
    Inherits ClassBasePropertiesObject

    ''' <summary>
    ''' Set by the constructor; the cast there throws if the manage object is not an OBJGrp.
    ''' </summary>
    Public m_group As OBJGrp = Nothing

    Public Sub New(ByVal objet As CLMObject, ByVal manobjet As CLMManageObject)
        ' Must run before anything reads m_object, which both the Elements getter and
        ' CElementsEditor use.
        MyBase.SetObjectBase(objet)
        m_group = CType(manobjet, OBJGrp)
    End Sub

    ''' <summary>
    ''' Redeclaring the name with Overloads hides the base property from the grid, while the getter
    ''' keeps the base value readable from code.
    ''' </summary>
    <Browsable(False )> _
    Public Overloads ReadOnly Property Maximize() As Boolean
        Get
            Return MyBase.Maximize
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property X() As Integer
        Get
            Return MyBase.X
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property Y() As Integer
        Get
            Return MyBase.Y
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property Width() As Integer
        Get
            Return MyBase.Width
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property Height() As Integer
        Get
            Return MyBase.Height
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property Delai_App() As String
        Get
            Return MyBase.Delai_App
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property Delai_DisApp() As String
        Get
            Return MyBase.Delai_DisApp
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property Effect() As String
        Get
            Return MyBase.Effect
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property Link() As CLink
        Get
            Return MyBase.Link
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property ToolTip() As String
        Get
            Return MyBase.ToolTip
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property RollOver() As String
        Get
            Return MyBase.RollOver
        End Get
    End Property
    <Browsable(False )> _
    Public Overloads ReadOnly Property Event_Action() As String
        Get
            Return MyBase.Event_Action
        End Get
    End Property
    ''' <summary>
    ''' The group's elements, picked in UCGroup through CElementsEditor. UCGroup writes the members
    ''' itself, so the value the editor returns changes nothing.
    ''' </summary>
    <Editor(GetType(CElementsEditor), GetType(System.Drawing.Design.UITypeEditor))> _
    Public Property Elements() As String
        Get
            ' Members come from the wrapped object; for example {"A", "B"} shows as "A, B", and no
            ' list at all shows as an empty string.
            Dim names() As String = Nothing
            m_object.GroupGetListObjects(names)
            If names Is Nothing Then Return ""
            Return String.Join(", ", names)
        End Get
        Set(ByVal value As String)
        End Set
    End Property
End Class
