<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDiff
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ocxDiff As ctlView3Diff
    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.ocxDiff = New ctlView3Diff
        Me.SuspendLayout()
        '
        'ocxDiff
        '
        Me.ocxDiff.Location = New System.Drawing.Point(264, 80)
        Me.ocxDiff.Name = "Label1"
        Me.ocxDiff.Size = New System.Drawing.Size(80, 80)
        Me.ocxDiff.TabIndex = 0
        Me.ocxDiff.Dock = DockStyle.Fill
        Me.ocxDiff.Text = "Label1"
        '
        'frmDiff
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(384, 273)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.ocxDiff})
        Me.Name = "frmDiff"
        Me.Text = "frmDiff"
        Me.ResumeLayout(False)

    End Sub

End Class
