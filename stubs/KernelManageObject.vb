' Stand-in for the host program's plug-in base (KernelManageObject, KernManage, KernFileIO), not
' the real host: the base class of object plug-ins, their lookup and the page file.
Imports System.IO
Imports LMHypKernelWrp9

Namespace KernelManageObject

    Public Class CLMManageObject
        Public m_privateobjectwrp As Object
        Public IsVirtual As Boolean

        Public Overridable Sub Init(ByVal objet As Object)
            m_privateobjectwrp = objet
        End Sub

        Public Overridable ReadOnly Property ObjectName() As String
            Get
                Return CType(m_privateobjectwrp, CLMObject).objectname
            End Get
        End Property

        Public Overridable Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
            Return True
        End Function

        Public Overridable Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
            Return True
        End Function

        Public Overridable Function SetPageMarkerTag() As String
            Return ""
        End Function

        Public Overridable Function Modify() As Boolean
            Return False
        End Function

        Public Overridable Sub Draw(ByVal graf As Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        End Sub

        Public Overridable Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Integer, ByVal hi As Integer)
        End Sub

        ''' <summary>Writes the object's CSS rule.</summary>
        Public Overridable Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
            fio.WriteString("#" & userid & " {position:absolute; left:" & x & "px; top:" & y & "px; width:" & w & "px; height:" & h & "px; z-index:" & zindex & "; visibility:" & If(visible, "visible", "hidden") & ";" & strCSSObj & "}")
            Return True
        End Function

        ''' <summary>Writes the opening of the object's layer.</summary>
        Public Overridable Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String, ByVal userid As String, ByRef tab As Integer) As Boolean
            fio.WriteString(strFrameStart & "<div id=""" & userid & """ title=""" & alt & """>")
            Return True
        End Function

        Public Overridable Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
            Return True
        End Function

        Public Overridable Function GetPresetName() As String
            Return ""
        End Function

        Public Overridable Function GetPropertyClass() As Object
            Return Nothing
        End Function

        Public Overridable Sub ShowTabElement(ByVal tab As TabPage)
        End Sub

        Public Overridable Sub CopyFrom(ByVal obj As CLMManageObject)
        End Sub

        Public Overridable Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        End Sub

        Public Overridable Function WantLink() As Integer
            Return 0
        End Function

        Public Overridable Function WantDefaultMouseEvents() As Boolean
            Return True
        End Function

        Public Overridable Function WantDefaultVisualActions() As Boolean
            Return True
        End Function

        Public Overridable Function WantDefaultControlBarActions() As Boolean
            Return True
        End Function

        Public Overridable Sub SetTabPosition(ByVal tab As Object)
        End Sub
    End Class

End Namespace

Namespace KernManage

    Public Class CKernelManage
        ''' <summary>The plug-in object that manages the named page object, Nothing for none.</summary>
        Public Function GetManageObjectFromName(ByVal kernel As CLMKernel, ByVal name As String) As KernelManageObject.CLMManageObject
            Dim obj As CLMObject = Nothing
            kernel.GetObjectFromName(name, obj)
            If obj Is Nothing Then Return Nothing
            Return obj.ManageObject
        End Function
    End Class

End Namespace

Namespace KernFileIO

    ''' <summary>A page file read and written one line at a time.</summary>
    Public Class KernFileIO
        Implements IDisposable
        Private m_writer As TextWriter
        Private m_reader As TextReader

        Public Sub New(ByVal writer As TextWriter)
            m_writer = writer
        End Sub

        Public Sub New(ByVal reader As TextReader)
            m_reader = reader
        End Sub

        ''' <summary>Opens a file for writing, or for reading when forWrite is False.</summary>
        Public Sub New(ByVal path As String, ByVal forWrite As Boolean)
            If forWrite Then m_writer = New StreamWriter(path) Else m_reader = New StreamReader(path)
        End Sub

        Public Sub WriteString(ByVal s As String)
            m_writer.WriteLine(s)
        End Sub

        ''' <summary>Reads the next line; False at the end of the file.</summary>
        Public Function LoadStringW(ByRef s As String) As Boolean
            s = m_reader.ReadLine()
            Return s IsNot Nothing
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            If m_writer IsNot Nothing Then m_writer.Dispose()
            If m_reader IsNot Nothing Then m_reader.Dispose()
        End Sub
    End Class

End Namespace
