<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RaldatixMail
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(RaldatixMail))
        Me.raldatixIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.iconMenü = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.KontenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AktualisierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AlleAktualisierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.HinzufügenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EntfernenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.RaldatixMailToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeaktivierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.usr = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.pwd = New System.Windows.Forms.TextBox()
        Me.iconMenü.SuspendLayout()
        Me.SuspendLayout()
        '
        'raldatixIcon
        '
        Me.raldatixIcon.ContextMenuStrip = Me.iconMenü
        Me.raldatixIcon.Icon = CType(resources.GetObject("raldatixIcon.Icon"), System.Drawing.Icon)
        Me.raldatixIcon.Text = "Raldatix Mail (Zum öffnen Anklicken, Menü mit Rechtsklick)"
        Me.raldatixIcon.Visible = True
        '
        'iconMenü
        '
        Me.iconMenü.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripSeparator1, Me.KontenToolStripMenuItem, Me.ToolStripSeparator2, Me.RaldatixMailToolStripMenuItem})
        Me.iconMenü.Name = "iconMenü"
        Me.iconMenü.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.iconMenü.ShowImageMargin = False
        Me.iconMenü.Size = New System.Drawing.Size(105, 60)
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(101, 6)
        '
        'KontenToolStripMenuItem
        '
        Me.KontenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AktualisierenToolStripMenuItem, Me.HinzufügenToolStripMenuItem, Me.EinstellenToolStripMenuItem, Me.EntfernenToolStripMenuItem})
        Me.KontenToolStripMenuItem.Name = "KontenToolStripMenuItem"
        Me.KontenToolStripMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.KontenToolStripMenuItem.Text = "Konten"
        '
        'AktualisierenToolStripMenuItem
        '
        Me.AktualisierenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AlleAktualisierenToolStripMenuItem, Me.ToolStripSeparator3})
        Me.AktualisierenToolStripMenuItem.Name = "AktualisierenToolStripMenuItem"
        Me.AktualisierenToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.AktualisierenToolStripMenuItem.Text = "aktualisieren"
        '
        'AlleAktualisierenToolStripMenuItem
        '
        Me.AlleAktualisierenToolStripMenuItem.Name = "AlleAktualisierenToolStripMenuItem"
        Me.AlleAktualisierenToolStripMenuItem.Size = New System.Drawing.Size(164, 22)
        Me.AlleAktualisierenToolStripMenuItem.Text = "alle aktualisieren"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(161, 6)
        '
        'HinzufügenToolStripMenuItem
        '
        Me.HinzufügenToolStripMenuItem.Name = "HinzufügenToolStripMenuItem"
        Me.HinzufügenToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.HinzufügenToolStripMenuItem.Text = "hinzufügen"
        '
        'EinstellenToolStripMenuItem
        '
        Me.EinstellenToolStripMenuItem.Name = "EinstellenToolStripMenuItem"
        Me.EinstellenToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.EinstellenToolStripMenuItem.Text = "konfigurieren"
        '
        'EntfernenToolStripMenuItem
        '
        Me.EntfernenToolStripMenuItem.Name = "EntfernenToolStripMenuItem"
        Me.EntfernenToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.EntfernenToolStripMenuItem.Text = "entfernen"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(101, 6)
        '
        'RaldatixMailToolStripMenuItem
        '
        Me.RaldatixMailToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EinstellungenToolStripMenuItem, Me.DeaktivierenToolStripMenuItem, Me.BeendenToolStripMenuItem})
        Me.RaldatixMailToolStripMenuItem.Name = "RaldatixMailToolStripMenuItem"
        Me.RaldatixMailToolStripMenuItem.Size = New System.Drawing.Size(104, 22)
        Me.RaldatixMailToolStripMenuItem.Text = "Raldatix Mail"
        '
        'EinstellungenToolStripMenuItem
        '
        Me.EinstellungenToolStripMenuItem.Name = "EinstellungenToolStripMenuItem"
        Me.EinstellungenToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.EinstellungenToolStripMenuItem.Text = "Einstellungen"
        '
        'DeaktivierenToolStripMenuItem
        '
        Me.DeaktivierenToolStripMenuItem.Name = "DeaktivierenToolStripMenuItem"
        Me.DeaktivierenToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.DeaktivierenToolStripMenuItem.Text = "Deaktivieren"
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.BeendenToolStripMenuItem.Text = "Beenden"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(62, 34)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(58, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Kennwort :"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(62, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 13)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Emailadresse :"
        '
        'usr
        '
        Me.usr.Location = New System.Drawing.Point(191, 8)
        Me.usr.Name = "usr"
        Me.usr.Size = New System.Drawing.Size(309, 20)
        Me.usr.TabIndex = 3
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(378, 76)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "Verbinden ..."
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(459, 76)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 5
        Me.Button2.Text = "Abbrechen"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(94, 57)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(406, 16)
        Me.CheckBox1.TabIndex = 6
        Me.CheckBox1.Text = "Zugangsdaten verschlüsselt speichern und beim Programmstart automatisch Postfach " & _
            "öffnen"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'pwd
        '
        Me.pwd.Location = New System.Drawing.Point(191, 31)
        Me.pwd.Name = "pwd"
        Me.pwd.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.pwd.Size = New System.Drawing.Size(309, 20)
        Me.pwd.TabIndex = 7
        '
        'RaldatixMail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.ClientSize = New System.Drawing.Size(546, 109)
        Me.Controls.Add(Me.pwd)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.usr)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Name = "RaldatixMail"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Raldatix Mail 1.0"
        Me.iconMenü.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents raldatixIcon As System.Windows.Forms.NotifyIcon
    Friend WithEvents iconMenü As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents RaldatixMailToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinstellungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DeaktivierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents KontenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AktualisierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HinzufügenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinstellenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EntfernenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AlleAktualisierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents usr As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents pwd As System.Windows.Forms.TextBox

End Class
