Imports System.IO
Imports LMHypKernelWrp9
Imports KernelManageObject

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>A page object that a class named LMForm manages, as the host's form plug-in does.</summary>
Public Class LMForm
    Inherits CLMManageObject
End Class

''' <summary>Builds a page in the host stand-in and a group on it, as the host does.</summary>
Public Module Page
    ''' <summary>Each entry is NAME or NAME=GROUP.</summary>
    Public Function Build(ByRef group As OBJGrp, ByVal ParamArray objects() As String) As CLMKernel
        ' The new kernel already holds a "Page" object, so the group and the listed objects come
        ' after it in page order.
        Dim kernel As New CLMKernel
        For Each entry As String In objects
            Dim parts() As String = entry.Split("="c)
            Dim obj As CLMObject = kernel.AddObject(parts(0))
            obj.Info = "object " & parts(0)
            If parts.Length > 1 Then obj.GroupName = parts(1)
        Next
        group = New OBJGrp
        ' Named from the preset name plus "1"; the tests rely on the result being "Group1".
        Dim grpobj As CLMObject = kernel.AddObject(group.GetPresetName() & "1")
        grpobj.ManageObject = group
        group.Init(grpobj)
        Return kernel
    End Function

    Public Function Members(ByVal group As OBJGrp) As String()
        Dim names() As String = Nothing
        ' The stub returns Nothing rather than an empty array for a group with no members, and
        ' Members passes that through.
        group.m_objectwrp.GroupGetListObjects(names)
        Return names
    End Function

    ''' <summary>Shows the group's tab in a window, as the host's object tab does.</summary>
    Public Function ShowTab(ByVal group As OBJGrp) As TabPage
        ' The sheet sits in a real form, so its controls get handles, and the tests can reach the
        ' window through FindForm to dispose it.
        Dim host As New Form, tabs As New TabControl With {.Dock = DockStyle.Fill}, sheet As New TabPage
        tabs.TabPages.Add(sheet)
        host.Controls.Add(tabs)
        ' The group's tab content is built before the window is shown; DoEvents then handles the
        ' messages that showing the window queues.
        group.ShowTabElement(sheet)
        host.Show()
        Application.DoEvents()
        Return sheet
    End Function
End Module

Public Class PageTests

    <Fact>
    Public Sub CreateMakesAVirtualGroupWithoutShowAndHide()
        Dim group As OBJGrp = Nothing
        ' A group with no members, so only its own setup is checked.
        Page.Build(group)
        Dim names() As String = Nothing, desc() As String = Nothing
        group.m_objectwrp.GetActionsName(names)
        group.m_objectwrp.GetActionsDescription(desc)

        Assert.Equal("Group1", group.ObjectName)
        Assert.True(group.m_objectwrp.IsGroup)
        Assert.True(group.IsVirtual)
        ' Of the four actions a page object starts with, Show and Hide are dropped; the other two
        ' keep their descriptions in the same order.
        Assert.Equal({"MoveTo(x,y);", "SetText(s);"}, names)
        Assert.Equal({"Moves the object", "Changes the text"}, desc)
        ' The same instance each time, so edits made through the grid reach the group's stored
        ' property object.
        Assert.Same(group.m_netcomclass, group.GetPropertyClass())
    End Sub

    <Fact>
    Public Sub PublishListsOnlyThePublishedNonFormMembers()
        Dim group As OBJGrp = Nothing
        ' Group1 gets Img1, Hidden1, Form1 and Txt1 in that page order; Other1 belongs to G2 and
        ' Free1 to no group.
        Dim kernel As CLMKernel = Page.Build(group, "Img1=Group1", "Hidden1=Group1", "Other1=G2", "Free1", "Form1=Group1", "Txt1=Group1")
        Dim obj As CLMObject = Nothing
        kernel.GetObjectFromName("Page", obj)
        ' The Page object is put in the group too, yet the expected list below leaves it out.
        obj.GroupName = "Group1"
        kernel.GetObjectFromName("Hidden1", obj)
        ' An object that is not published must be left out of objlist.
        obj.PublishOnInternet = False
        kernel.GetObjectFromName("Form1", obj)
        ' Form1 is now managed by a class named LMForm and must be left out as well.
        obj.ManageObject = New LMForm
        ' Visible, so the second argument of LMGroup is 1.
        group.m_objectwrp.IsInitialyVisible = True

        Dim text As New StringWriter
        Assert.True(group.ExportToDHTML(New KernFileIO.KernFileIO(text), "Group1", ""))

        ' Only Img1 and Txt1 remain, numbered 0 and 1 with no gaps for the skipped objects.
        ' Replace evens out WriteLine's line endings, and TrimEnd drops the last newline.
        Assert.Equal("objlist = new Array();" & vbLf & "objlist[0] = ""Img1"";" & vbLf & "objlist[1] = ""Txt1"";" & vbLf &
                     "LMObjects[objindex++] = LMGroup(""Group1"",1,objlist);", text.ToString().Replace(vbCrLf, vbLf).TrimEnd())
        group.m_objectwrp.IsInitialyVisible = False
        text = New StringWriter
        group.ExportToDHTML(New KernFileIO.KernFileIO(text), "Group1", "")
        Assert.EndsWith("LMGroup(""Group1"",0,objlist);", text.ToString().TrimEnd())
    End Sub

    <Fact>
    Public Sub SaveAndLoadKeepTheOpenState()
        Dim group As OBJGrp = Nothing
        Page.Build(group)
        Assert.Equal("GROUP {", group.SetPageMarkerTag())
        ' Both states are tested, so a fixed value cannot pass.
        For Each open As Boolean In {True, False}
            group.m_objectwrp.IsGroupOpen = open
            Dim text As New StringWriter
            Assert.True(group.Save(New KernFileIO.KernFileIO(text)))
            ' Save writes a single line: "1" for open, "0" for closed.
            Assert.Equal(If(open, "1", "0"), text.ToString().TrimEnd())

            ' The flag is flipped before loading, so only Load can bring back the saved value.
            group.m_objectwrp.IsGroupOpen = Not open
            Assert.True(group.Load(New KernFileIO.KernFileIO(New StringReader(text.ToString()))))
            Assert.Equal(open, group.m_objectwrp.IsGroupOpen)
        Next
    End Sub

End Class
