' Stand-in for the host program's shared resources library (LMWebCreatorKernelRes9, LMUtilRes9),
' not the real host: the property-grid base, the helpers and the controls that LMGrp uses.
Imports System.ComponentModel
Imports System.Text.RegularExpressions
Imports LMHypKernelWrp9

Namespace LMWebCreatorKernelRes9

    ''' <summary>Base of the property-grid views of page objects.</summary>
    Public Class ClassBasePropertiesObject
        Public m_object As CLMObject
        ''' <summary>Set by the host when it shows the object in its grid.</summary>
        Public m_propertygrid As PropertyGrid

        Public Sub SetObjectBase(ByVal obj As CLMObject)
            m_object = obj
        End Sub

        Public Property Maximize() As Boolean
        Public Property X() As Integer
        Public Property Y() As Integer
        Public Property Width() As Integer
        Public Property Height() As Integer
        Public Property Delai_App() As String = ""
        Public Property Delai_DisApp() As String = ""
        Public Property Effect() As String = ""
        Public Property Link() As CLink
        Public Property ToolTip() As String = ""
        Public Property RollOver() As String = ""
        Public Property Event_Action() As String = ""
    End Class

    Public Class VBHelpers
        ''' <summary>The host's language pass; the stand-in has one language and leaves the controls as they are.</summary>
        Public Shared Sub LMInitControls(ByVal controls As Control.ControlCollection, ByVal kernel As CLMKernel)
        End Sub

        ''' <summary>True for a JavaScript identifier.</summary>
        Public Function IsObjectNameValid(ByVal kernel As CLMKernel, ByVal name As String) As Boolean
            Return Regex.IsMatch(name, "^[A-Za-z_$][A-Za-z0-9_$]*$")
        End Function
    End Class

    ''' <summary>Checked list of page objects, each row a name and its info.</summary>
    Public Class LMCheckedListBox
        Inherits CheckedListBox

        Public m_kernel As CLMKernel
        Private m_byCode As Boolean

        ''' <summary>Raised after the user ticks or unticks a row, not for SetItemChecked.</summary>
        Public Event CheckedItemsChanged()

        Private Class Row
            Public Name As String
            Public Info As String
            Public Overrides Function ToString() As String
                Return If(Info = "", Name, Name & "  - " & Info)
            End Function
        End Class

        Public Sub ItemsClear()
            Items.Clear()
        End Sub

        Public Sub Add(ByVal name As String, ByVal info As String, ByVal checked As Boolean, ByVal hbitmap As Integer)
            m_byCode = True
            Items.Add(New Row With {.Name = name, .Info = info}, checked)
            m_byCode = False
        End Sub

        Public Function GetNameItem(ByVal i As Integer) As String
            Return CType(Items(i), Row).Name
        End Function

        Public ReadOnly Property CheckedItemsCount() As Integer
            Get
                Return CheckedItems.Count
            End Get
        End Property

        Public Function GetCheckedItem(ByVal i As Integer) As String
            Return CType(CheckedItems(i), Row).Name
        End Function

        Public Shadows Sub SetItemChecked(ByVal index As Integer, ByVal value As Boolean)
            m_byCode = True
            MyBase.SetItemChecked(index, value)
            m_byCode = False
        End Sub

        Protected Overrides Sub OnItemCheck(ByVal ice As ItemCheckEventArgs)
            MyBase.OnItemCheck(ice)
            ' The row changes after this returns, so the event is raised once it has.
            If Not m_byCode Then BeginInvoke(New MethodInvoker(Sub() RaiseEvent CheckedItemsChanged()))
        End Sub
    End Class

    Public Class PositionDlgInPropertygrid
        ''' <summary>Places the drop-down form beside the grid.</summary>
        Public Sub Position(ByVal grid As PropertyGrid, ByVal form As Form)
            If grid Is Nothing OrElse Not grid.IsHandleCreated Then Exit Sub
            form.StartPosition = FormStartPosition.Manual
            form.Location = grid.PointToScreen(New Point(grid.Width, 0))
        End Sub
    End Class

End Namespace

Namespace LMUtilRes9

    ''' <summary>A separator line.</summary>
    Public Class LMShadowLine
        Inherits Control

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            e.Graphics.DrawLine(SystemPens.ControlDark, 0, 0, Width, 0)
            e.Graphics.DrawLine(SystemPens.ControlLightLight, 0, 1, Width, 1)
        End Sub
    End Class

End Namespace
