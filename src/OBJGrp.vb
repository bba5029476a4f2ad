' Manages a group element: a virtual object that draws nothing, whose wrapper is flagged as a
' group and which gathers other page objects under its name. Init must run first, because it
' stores the wrapper, kernel, property class and thumbnail that the other members read, and it
' removes the Show and Hide actions. The open state is saved as one numeric string. DHTML export
' writes a script array of member names followed by an LMGroup call.
Imports LMHypKernelWrp9
Imports KernelManageObject
Imports KernFileIO
Imports KernManage
Imports System.Drawing
Imports System.Reflection
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Resources

Public Class OBJGrp
    Inherits CLMManageObject

    Private m_kernel As CLMKernel
    Private m_kernelmanage As CKernelManage
    Public m_netcomclass As GroupPropertyClass
    Public m_bmpThumbnail As Bitmap

    ''' <summary>
    ''' Supplies the thumbnail bitmap and the abbreviated preset name from the LMGrp.strings
    ''' resources of this assembly.
    ''' </summary>
    Private m_ResMan As ResourceManager = New ResourceManager("LMGrp.strings", [GetType]().Assembly)

    ''' <summary>
    ''' Copies every action except Show(); and Hide(); into new arrays, keeping their order, and
    ''' writes them back. The new arrays hold nb - 2 entries (for example, 5 actions give indices 0
    ''' to 2), so each of the two must occur exactly once.
    ''' </summary>
    Private Sub RemoveActions()
        Dim actions() As String
        Dim desc() As String
        Dim nb As Integer
        actions = Nothing
        m_objectwrp.GetActionsName(actions)
        ' Descriptions are paired with names by index, so both lists must have the same order and
        ' length.
        m_objectwrp.GetActionsDescription(desc)
        nb = actions.Count
        Dim new_action(nb - 1 - 2) As String
        Dim new_desc(nb - 1 - 2) As String
        Dim c As Integer
        c = 0
        Dim i As Integer
        For i = 0 To nb - 1
            If actions(i) <> "Show();" And actions(i) <> "Hide();" Then
                new_action(c) = actions(i)
                new_desc(c) = desc(i)
                c = c + 1
            End If
        Next
        m_objectwrp.SetActionsNameDescription(new_action, new_desc)
    End Sub

    ''' <summary>
    ''' The wrapper is stored first because m_objectwrp reads it; the kernel fetched here is the one
    ''' ExportToDHTML later enumerates.
    ''' </summary>
    Public Overrides Sub Init(ByVal objet As Object)
        m_privateobjectwrp = objet
        m_objectwrp.GetKernel(m_kernel)
        m_kernelmanage = New CKernelManage
        m_netcomclass = New GroupPropertyClass(m_objectwrp, Me)
        m_objectwrp.IsGroup = True
        m_bmpThumbnail = CType(m_ResMan.GetObject("ImageThumbnail"), Bitmap)
        ' Magenta pixels in the resource bitmap become transparent when DrawThumbnail scales it.
        m_bmpThumbnail.MakeTransparent(Color.Magenta)

        RemoveActions()

        IsVirtual = True
    End Sub

    Public Overrides ReadOnly Property ObjectName() As String
        Get
            If m_objectwrp Is Nothing Then
                Return ""
            End If
            Return m_objectwrp.objectname
        End Get
    End Property

    Public Overloads ReadOnly Property m_objectwrp() As CLMObject
        Get
            Return m_privateobjectwrp
        End Get
    End Property

    Public Overrides Function Load(ByVal fio As KernFileIO.KernFileIO) As Boolean
        Dim str As String
        fio.LoadStringW(str)
        ' CBool accepts the numeric text that Save writes, so "1" gives True and "0" gives False.
        m_objectwrp.IsGroupOpen = CBool(str)
        Return True
    End Function

    Public Overrides Function SetPageMarkerTag() As String
        Return "GROUP {"
    End Function

    Public Overrides Function Save(ByVal fio As KernFileIO.KernFileIO) As Boolean
        ' CInt(True) is -1, so negating it gives "1" for an open group and "0" for a closed one.
        fio.WriteString(CStr(-CInt(m_objectwrp.IsGroupOpen)))
        Return True
    End Function

    Public Overrides Function Modify() As Boolean
        Dim fg As FormGroup = New FormGroup(Me, m_objectwrp)
        Dim accepted As Boolean = False
        ' Only an OK result counts as a change; the form is disposed either way.
        If fg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            accepted = True
        End If
        fg.Dispose()
        fg = Nothing
        Return accepted
    End Function

    Public Overrides Sub Draw(ByVal graf As Graphics, ByVal xi As Integer, ByVal yi As Integer, ByVal wi As Integer, ByVal hi As Integer)
        ' ne fait rien, mouahahahhhaaaa
    End Sub

    Public Overrides Sub DrawThumbnail(ByVal graf As Graphics, ByVal wi As Integer, ByVal hi As Integer)
        graf.DrawImage(m_bmpThumbnail, 0, 0, wi, hi)
    End Sub

    Public Overrides Function ExportCSSObject(ByVal fio As KernFileIO.KernFileIO, ByVal strCSSObj As String, ByVal strCSSFrame As String, ByVal userid As String, ByVal zindex As Integer, ByVal visible As Boolean, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Boolean
        MyBase.ExportCSSObject(fio, strCSSObj, strCSSFrame, userid, zindex, visible, x, y, w, h)
        Return True
    End Function

    Public Overrides Function ExportHTMLLayoutObjectPre(ByVal fio As KernFileIO.KernFileIO, ByVal strFrameStart As String, ByVal strFrameEnd As String, ByVal alt As String,
                            ByVal userid As String, ByRef tab As Integer) As Boolean
        MyBase.ExportHTMLLayoutObjectPre(fio, strFrameStart, strFrameEnd, alt, userid, tab)
        Return True
    End Function

    ''' <summary>
    ''' Writes each published object whose GroupName equals userid, skipping forms, as consecutive
    ''' objlist entries. For example, if only names 2 and 5 qualify, they become objlist[0] and
    ''' objlist[1]. If the kernel returns no list, the empty array has already been written and
    ''' False is returned.
    ''' </summary>
    Public Overrides Function ExportToDHTML(ByVal fio As KernFileIO.KernFileIO, ByVal userid As String, ByVal strBaseParam As String) As Boolean
        fio.WriteString("objlist = new Array();")
        Dim listobj As String()
        Dim i As Integer
        Dim obj As CLMObject
        Dim obj_man As CLMManageObject
        Dim j As Integer

        m_kernel.GetListObjectName(listobj)
        If listobj Is Nothing Then Return False
        j = 0
        ' Starts at 1, so the first name in the kernel list is never considered.
        For i = 1 To listobj.Count - 1
            m_kernel.GetObjectFromName(listobj(i), obj)
            If obj Is Nothing Then Continue For
            If Not obj.PublishOnInternet Then Continue For
            If obj.GroupName <> userid Then Continue For
            obj_man = m_kernelmanage.GetManageObjectFromName(m_kernel, listobj(i))
            If obj_man IsNot Nothing Then
                ' Matches the exact runtime class name only.
                If obj_man.GetType().Name = "LMForm" Then Continue For
            End If
            fio.WriteString("objlist[" & CStr(j) & "] = """ & listobj(i) & """;")
            j = j + 1
        Next
        ' Visibility is passed as 1 or 0, using the same negated CInt as Save.
        fio.WriteString("LMObjects[objindex++] = LMGroup(""" & userid & """," & CStr(-CInt(m_objectwrp.IsInitialyVisible)) & ",objlist);")
        Return True
    End Function

    Public Overrides Function GetPresetName() As String
        Return m_ResMan.GetString("RES_ABRVNAME")
    End Function

    Public Overrides Function GetPropertyClass() As Object
        Return m_netcomclass
    End Function

    Public Overrides Sub ShowTabElement(ByVal tab As System.Windows.Forms.TabPage)
        Dim tabgrp As TabGroup
        tabgrp = New TabGroup(Me, m_objectwrp)
        tabgrp.BackColor = Color.FromKnownColor(System.Drawing.KnownColor.Control)
        tabgrp.ForeColor = Color.FromKnownColor(System.Drawing.KnownColor.WindowText)
        tabgrp.Dock = DockStyle.Fill
        tab.Controls.Add(tabgrp)
        ' Init runs after the control is docked and added to the tab, so it already has its
        ' parent.
        tabgrp.Init()
    End Sub

    Public Overrides Sub CopyFrom(ByVal obj As CLMManageObject)

    End Sub

    ''' <summary>
    ''' A new group starts with zero width and height.
    ''' </summary>
    Public Overrides Sub GetDefaultWH(ByRef w As Integer, ByRef h As Integer)
        w = 0
        h = 0
    End Sub

    ''' <summary>
    ''' The group takes no link, no default mouse events and no control-bar actions, but keeps the
    ''' default visual actions.
    ''' </summary>
    Public Overrides Function WantLink() As Integer
        Return 0
    End Function
    Public Overrides Function WantDefaultMouseEvents() As Boolean
        Return False
    End Function
    Public Overrides Function WantDefaultVisualActions() As Boolean
        Return True
    End Function
    Public Overrides Function WantDefaultControlBarActions() As Boolean
        Return False
    End Function
    Public Overrides Sub SetTabPosition(ByVal tab As Object)
        ' Late-bound because tab is typed Object; the call fails at run time if the object has no
        ' Visible member.
        tab.Visible = False
    End Sub
End Class
