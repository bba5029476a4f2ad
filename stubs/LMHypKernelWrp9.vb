' Stand-in for the host program's page kernel (LMHypKernelWrp9), not the real host: a page of
' named objects kept in a list, with only the members that LMGrp calls.
Namespace LMHypKernelWrp9

    Public Class CLMKernel
        Friend Objects As New List(Of CLMObject)
        ''' <summary>The undo steps recorded so far, newest last.</summary>
        Public UndoSteps As New List(Of String)

        Public Sub New()
            AddObject("Page")
        End Sub

        ''' <summary>Puts a new object on the page; the host's way of creating one.</summary>
        Public Function AddObject(ByVal name As String) As CLMObject
            Dim obj As New CLMObject(Me, name)
            Objects.Add(obj)
            Return obj
        End Function

        Public Sub GetListObjectName(ByRef names() As String)
            names = Objects.Select(Function(o) o.objectname).ToArray()
        End Sub

        Public Sub GetListObjectNameFull(ByRef names() As String, ByRef ids() As Integer, ByRef types() As Integer, ByRef hbitmaps() As Integer, ByVal w As Integer, ByVal h As Integer)
            GetListObjectName(names)
            ids = Enumerable.Range(0, Objects.Count).ToArray()
            types = New Integer(Objects.Count - 1) {}
            hbitmaps = New Integer(Objects.Count - 1) {}
        End Sub

        Public Sub GetObjectFromName(ByVal name As String, ByRef obj As CLMObject)
            obj = Objects.Find(Function(o) o.objectname = name)
        End Sub

        Public Function IsObjectNameExist(ByVal name As String) As Boolean
            Return Objects.Exists(Function(o) o.objectname = name)
        End Function

        Public Sub GetAppliactionLanguage(ByRef lang As String)
            lang = "en-US"
        End Sub

        Public Sub GetDefaultPosition(ByRef x As Long, ByRef y As Long, ByVal w As Integer, ByVal h As Integer)
            x = 10
            y = 10
        End Sub

        Public Sub PushUndoModifyObject(ByVal obj As CLMObject, ByVal b As Boolean)
            UndoSteps.Add("modify " & obj.objectname)
        End Sub

        Public Sub UndoPropertyMarkBegin(ByVal b As Boolean)
            UndoSteps.Add("mark")
        End Sub
    End Class

    Public Class CLMObject
        Private m_kernel As CLMKernel
        Private m_name As String
        Private m_actions As String() = {"Show();", "Hide();", "MoveTo(x,y);", "SetText(s);"}
        Private m_descriptions As String() = {"Shows the object", "Hides the object", "Moves the object", "Changes the text"}
        Public Info As String = ""
        Public GroupName As String = ""
        Public IsGroup As Boolean
        Public IsGroupOpen As Boolean
        Public IsInitialyVisible As Boolean
        Public PublishOnInternet As Boolean = True
        ''' <summary>The plug-in object that manages this page object, if any.</summary>
        Public ManageObject As KernelManageObject.CLMManageObject

        Friend Sub New(ByVal kernel As CLMKernel, ByVal name As String)
            m_kernel = kernel
            m_name = name
        End Sub

        ''' <summary>Renaming a group carries its members along.</summary>
        Public Property objectname() As String
            Get
                Return m_name
            End Get
            Set(ByVal value As String)
                For Each o As CLMObject In m_kernel.Objects
                    If o.GroupName = m_name Then o.GroupName = value
                Next
                m_name = value
            End Set
        End Property

        Public Sub GetKernel(ByRef k As CLMKernel)
            k = m_kernel
        End Sub

        Public Sub GetActionsName(ByRef names() As String)
            names = CType(m_actions.Clone(), String())
        End Sub

        Public Sub GetActionsDescription(ByRef desc() As String)
            desc = CType(m_descriptions.Clone(), String())
        End Sub

        Public Sub SetActionsNameDescription(ByVal names() As String, ByVal desc() As String)
            m_actions = names
            m_descriptions = desc
        End Sub

        Public Sub GroupGetListObjects(ByRef names() As String)
            names = m_kernel.Objects.Where(Function(o) o.GroupName = m_name).Select(Function(o) o.objectname).ToArray()
            If names.Length = 0 Then names = Nothing
        End Sub

        Public Sub GroupSetListObjects(ByVal names() As String)
            For Each o As CLMObject In m_kernel.Objects
                If o.GroupName = m_name Then o.GroupName = ""
                If names IsNot Nothing AndAlso names.Contains(o.objectname) Then o.GroupName = m_name
            Next
        End Sub
    End Class

    ''' <summary>Type of the hidden Link property.</summary>
    Public Class CLink
    End Class

End Namespace
