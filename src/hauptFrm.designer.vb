<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class hauptFrm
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

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.emailListe = New System.Windows.Forms.ListView()
        Me.SuspendLayout()
        '
        'emailListe
        '
        Me.emailListe.Dock = System.Windows.Forms.DockStyle.Fill
        Me.emailListe.Name = "emailListe"
        Me.emailListe.TabIndex = 0
        Me.emailListe.View = System.Windows.Forms.View.Details
        '
        'hauptFrm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(640, 400)
        Me.Controls.Add(Me.emailListe)
        Me.Name = "hauptFrm"
        Me.Text = "Raldatix Mail"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents emailListe As System.Windows.Forms.ListView

End Class
