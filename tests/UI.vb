''' <summary>
''' Acts on the windows that open while a modal call runs, as a person would: each step waits
''' for the next active window that fits, then acts on it from a timer.
''' </summary>
Public Module UI
    ''' <summary>The first exception thrown by a step, or a step's time-out; the open windows are closed then.</summary>
    Public Failure As Exception

    Private Sub Fail(ByVal ex As Exception)
        Failure = ex
        For Each open As Form In Application.OpenForms.Cast(Of Form).ToArray()
            open.DialogResult = DialogResult.Cancel
        Next
    End Sub

    Public Function OnForm(ByVal fits As Func(Of Form, Boolean), ByVal act As Action(Of Form)) As Timer
        Dim timer As New Timer With {.Interval = 50}
        Dim ticks As Integer = 0
        AddHandler timer.Tick,
            Sub()
                Dim f As Form = Form.ActiveForm
                ticks += 1
                If ticks > 200 Then
                    timer.Dispose()
                    Fail(New TimeoutException("no window fitted (is a window manager running?)"))
                    Exit Sub
                End If
                If f Is Nothing OrElse Not fits(f) Then Exit Sub
                timer.Dispose()
                Try
                    act(f)
                Catch ex As Exception
                    Fail(ex)
                End Try
            End Sub
        timer.Start()
        Return timer
    End Function

    ''' <summary>Answers the next message box with that caption by pressing the button.</summary>
    Public Function Answer(ByVal caption As String, ByVal button As String, Optional ByVal answered As List(Of String) = Nothing) As Timer
        Return OnForm(Function(f) f.Text = caption, Sub(f)
                                                 If answered IsNot Nothing Then answered.Add(caption)
                                                 Find(Of Button)(f, button).PerformClick()
                                             End Sub)
    End Function

    ''' <summary>The control with that name, or for a button that text.</summary>
    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal name As String) As T
        For Each c As Control In parent.Controls
            If TypeOf c Is T AndAlso (c.Name = name OrElse (TypeOf c Is Button AndAlso c.Text.Replace("&", "") = name)) Then Return CType(c, T)
            Dim inner As T = Find(Of T)(c, name)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function

    Public Function Rows(ByVal list As LMWebCreatorKernelRes9.LMCheckedListBox) As String()
        Return Enumerable.Range(0, list.Items.Count).Select(Function(i) list.GetNameItem(i)).ToArray()
    End Function

    Public Function Checked(ByVal list As LMWebCreatorKernelRes9.LMCheckedListBox) As String()
        Return Enumerable.Range(0, list.CheckedItemsCount).Select(Function(i) list.GetCheckedItem(i)).ToArray()
    End Function

    Public Function Row(ByVal list As LMWebCreatorKernelRes9.LMCheckedListBox, ByVal name As String) As Integer
        Return Array.IndexOf(Rows(list), name)
    End Function
End Module
