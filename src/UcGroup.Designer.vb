<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class UCGroup
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ButCancel As System.Windows.Forms.Button
    Friend WithEvents ButOk As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Public WithEvents lbElements As LMWebCreatorKernelRes9.LMCheckedListBox
    Friend WithEvents RadioShowNotUse As System.Windows.Forms.RadioButton
    Friend WithEvents RadioShowAll As System.Windows.Forms.RadioButton
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(UCGroup))
        Me.ButCancel = New System.Windows.Forms.Button
        Me.lbElements = New LMWebCreatorKernelRes9.LMCheckedListBox
        Me.ButOk = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.RadioShowAll = New System.Windows.Forms.RadioButton
        Me.RadioShowNotUse = New System.Windows.Forms.RadioButton
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ButCancel
        '
        Me.ButCancel.AccessibleDescription = Nothing
        Me.ButCancel.AccessibleName = Nothing
        resources.ApplyResources(Me.ButCancel, "ButCancel")
        Me.ButCancel.BackgroundImage = Nothing
        Me.ButCancel.Font = Nothing
        Me.ButCancel.Name = "ButCancel"
        '
        'lbElements
        '
        Me.lbElements.AccessibleDescription = Nothing
        Me.lbElements.AccessibleName = Nothing
        resources.ApplyResources(Me.lbElements, "lbElements")
        Me.lbElements.BackgroundImage = Nothing
        Me.lbElements.CheckOnClick = True
        Me.lbElements.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbElements.Font = Nothing
        Me.lbElements.Name = "lbElements"
        '
        'ButOk
        '
        Me.ButOk.AccessibleDescription = Nothing
        Me.ButOk.AccessibleName = Nothing
        resources.ApplyResources(Me.ButOk, "ButOk")
        Me.ButOk.BackgroundImage = Nothing
        Me.ButOk.Font = Nothing
        Me.ButOk.Name = "ButOk"
        '
        'Panel1
        '
        Me.Panel1.AccessibleDescription = Nothing
        Me.Panel1.AccessibleName = Nothing
        resources.ApplyResources(Me.Panel1, "Panel1")
        Me.Panel1.BackgroundImage = Nothing
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.lbElements)
        Me.Panel1.Controls.Add(Me.RadioShowAll)
        Me.Panel1.Controls.Add(Me.RadioShowNotUse)
        Me.Panel1.Controls.Add(Me.ButCancel)
        Me.Panel1.Controls.Add(Me.ButOk)
        Me.Panel1.Font = Nothing
        Me.Panel1.Name = "Panel1"
        '
        'RadioShowAll
        '
        Me.RadioShowAll.AccessibleDescription = Nothing
        Me.RadioShowAll.AccessibleName = Nothing
        resources.ApplyResources(Me.RadioShowAll, "RadioShowAll")
        Me.RadioShowAll.BackgroundImage = Nothing
        Me.RadioShowAll.Font = Nothing
        Me.RadioShowAll.Name = "RadioShowAll"
        '
        'RadioShowNotUse
        '
        Me.RadioShowNotUse.AccessibleDescription = Nothing
        Me.RadioShowNotUse.AccessibleName = Nothing
        resources.ApplyResources(Me.RadioShowNotUse, "RadioShowNotUse")
        Me.RadioShowNotUse.BackgroundImage = Nothing
        Me.RadioShowNotUse.Font = Nothing
        Me.RadioShowNotUse.Name = "RadioShowNotUse"
        '
        'UCGroup
        '
        Me.AccessibleDescription = Nothing
        Me.AccessibleName = Nothing
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        resources.ApplyResources(Me, "$this")
        Me.BackgroundImage = Nothing
        Me.ControlBox = False
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Icon = Nothing
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "UCGroup"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
