' Example program that plays the host's part (a stand-in, not the real host program): it puts a
' page in the host stand-in, creates a group on it and shows the group's window parts.
' Usage: Example.exe [--file PATH] NAME[=GROUP] ...
Imports System.IO
Imports LMHypKernelWrp9
Imports LMGrp

Module Program
    ''' <summary>
    ''' The one group plug-in the window shows; Main sets it before the form runs, and every button
    ''' handler and ShowGroup act on it.
    ''' </summary>
    Private m_group As OBJGrp
    ''' <summary>
    ''' Stays Nothing unless --file is given, which skips loading in Main and leaves the Save button
    ''' disabled.
    ''' </summary>
    Private m_file As String
    Private m_form As Form
    Private m_grid As PropertyGrid
    Private m_tab As TabPage

    Sub Main(ByVal args() As String)
        Dim kernel As New CLMKernel
        Dim i As Integer = 0
        While i < args.Length
            If args(i) = "--file" Then
                i += 1
                m_file = args(i)
            Else
                ' An argument such as "Mem1=Group1" gives {"Mem1", "Group1"}, so Mem1 joins
                ' Group1; a plain "Free1" gives one part and stays outside any group. This is the
                ' same parsing as Page.Build in the tests.
                Dim parts() As String = args(i).Split("="c)
                Dim obj As CLMObject = kernel.AddObject(parts(0))
                obj.Info = "object " & parts(0)
                If parts.Length > 1 Then obj.GroupName = parts(1)
            End If
            i += 1
        End While

        m_group = New OBJGrp
        ' The group's page object is named from its preset name plus "1"; the tests expect
        ' "Group1", so arguments written as NAME=Group1 start out as its members.
        Dim grpobj As CLMObject = kernel.AddObject(m_group.GetPresetName() & "1")
        ' The page object and the plug-in point at each other before Init runs, in the same order
        ' as Page.Build.
        grpobj.ManageObject = m_group
        m_group.Init(grpobj)
        ' A path that does not exist yet is not read, so the group keeps its defaults and the
        ' first Save creates the file.
        If m_file IsNot Nothing AndAlso File.Exists(m_file) Then
            Using fio As New KernFileIO.KernFileIO(m_file, False)
                Dim tag As String = Nothing
                ' The first line is the marker tag that SaveClick writes ("GROUP {" in the tests);
                ' it is read and dropped so that Load starts at the group's own data.
                fio.LoadStringW(tag)
                m_group.Load(fio)
            End Using
        End If

        m_form = New Form With {.ClientSize = New Size(640, 420)}
        m_grid = New PropertyGrid With {.Dock = DockStyle.Fill}
        Dim tabs As New TabControl With {.Dock = DockStyle.Right, .Width = 280}
        m_tab = New TabPage("Object")
        tabs.TabPages.Add(m_tab)
        Dim thumbnail As New PictureBox With {.Dock = DockStyle.Left, .Width = 72, .BorderStyle = BorderStyle.FixedSingle}
        AddHandler thumbnail.Paint, Sub(s, e) m_group.DrawThumbnail(e.Graphics, 64, 64)
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .Height = 72}
        buttons.Controls.Add(thumbnail)
        AddButton(buttons, "Properties...", AddressOf ModifyClick)
        AddButton(buttons, "Publish", AddressOf PublishClick)
        ' Save is enabled only with --file, since SaveClick opens m_file.
        AddButton(buttons, "Save", AddressOf SaveClick).Enabled = m_file IsNot Nothing
        ' The Fill grid comes first in the collection so it is docked last and takes the space
        ' that the bottom buttons and the right-hand tabs leave.
        m_form.Controls.AddRange({m_grid, tabs, buttons})
        ' Fills the grid and the tab once before the window opens; after that, only a successful
        ' Modify refreshes them.
        ShowGroup()
        Application.Run(m_form)
    End Sub

    Private Function AddButton(ByVal panel As Panel, ByVal text As String, ByVal click As EventHandler) As Button
        Dim b As New Button With {.Text = text, .Width = 100, .Margin = New Padding(8, 24, 0, 0)}
        AddHandler b.Click, click
        panel.Controls.Add(b)
        Return b
    End Function

    ''' <summary>Shows the group in the grid and the tab, as the host does on selection.</summary>
    Private Sub ShowGroup()
        ' The title follows the group's name, so a rename made in the dialog shows after the next
        ' ShowGroup.
        m_form.Text = m_group.ObjectName
        Dim props As LMWebCreatorKernelRes9.ClassBasePropertiesObject = m_group.GetPropertyClass()
        props.m_propertygrid = m_grid
        m_grid.SelectedObject = props
        ' ToArray takes a copy first, because disposing a control removes it from m_tab.Controls
        ' and the loop would otherwise change the collection it walks.
        For Each c As Control In m_tab.Controls.Cast(Of Control).ToArray()
            c.Dispose()
        Next
        ' The group builds its controls into the page, which is now empty.
        m_group.ShowTabElement(m_tab)
    End Sub

    Private Sub ModifyClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Modify returns True when the dialog is accepted and False on Cancel (see WindowTests);
        ' only an accepted dialog redraws the grid and the tab.
        If m_group.Modify() Then ShowGroup()
    End Sub

    Private Sub PublishClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim fio As New KernFileIO.KernFileIO(Console.Out)
        Dim name As String = m_group.ObjectName
        ' tab is passed ByRef to ExportHTMLLayoutObjectPre and starts at 0.
        Dim w, h, tab As Integer
        m_group.GetDefaultWH(w, h)
        ' Writes the CSS rule at position 0,0 with z-index 1; the group's initial visibility
        ' decides whether it is visible or hidden.
        m_group.ExportCSSObject(fio, "", "", name, 1, m_group.m_objectwrp.IsInitialyVisible, 0, 0, w, h)
        m_group.ExportHTMLLayoutObjectPre(fio, "", "", "", name, tab)
        ' Writes the script that PageTests expects: an objlist array of the published members
        ' followed by one LMGroup call.
        m_group.ExportToDHTML(fio, name, "")
        Console.Out.Flush()
    End Sub

    Private Sub SaveClick(ByVal sender As Object, ByVal e As EventArgs)
        ' Using closes the writer, which flushes the file. The marker line is written before the
        ' group's data, the same order in which Main reads it back.
        Using fio As New KernFileIO.KernFileIO(m_file, True)
            fio.WriteString(m_group.SetPageMarkerTag())
            m_group.Save(fio)
        End Using
    End Sub
End Module
