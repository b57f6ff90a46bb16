Namespace MESLIB
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.Connect = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.TextBox2 = New System.Windows.Forms.TextBox
        Me.Optionen = New System.Windows.Forms.Button
        Me.Abgleich = New System.Windows.Forms.Button
        Me.Abbruch = New System.Windows.Forms.Button
        Me.Messung = New System.Windows.Forms.Button
        Me.ButStop = New System.Windows.Forms.Button
        Me.TextBox3 = New System.Windows.Forms.TextBox
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.DateiToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.HilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.InfoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AnleitungToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.COMPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EinstellungenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.COM1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.COM2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.COM3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.COM4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.COM8ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Connect
        '
        Me.Connect.Location = New System.Drawing.Point(12, 182)
        Me.Connect.Name = "Connect"
        Me.Connect.Size = New System.Drawing.Size(75, 23)
        Me.Connect.TabIndex = 0
        Me.Connect.Text = "Connect"
        Me.Connect.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.BackColor = System.Drawing.Color.LightGray
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.TextBox1.Location = New System.Drawing.Point(93, 182)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(249, 20)
        Me.TextBox1.TabIndex = 2
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 115200
        '
        'Timer1
        '
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(295, 44)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(38, 24)
        Me.TextBox2.TabIndex = 3
        Me.TextBox2.Visible = False
        '
        'Optionen
        '
        Me.Optionen.Location = New System.Drawing.Point(12, 45)
        Me.Optionen.Name = "Optionen"
        Me.Optionen.Size = New System.Drawing.Size(75, 23)
        Me.Optionen.TabIndex = 5
        Me.Optionen.Text = "Optionen"
        Me.Optionen.UseVisualStyleBackColor = True
        '
        'Abgleich
        '
        Me.Abgleich.Location = New System.Drawing.Point(12, 73)
        Me.Abgleich.Name = "Abgleich"
        Me.Abgleich.Size = New System.Drawing.Size(75, 23)
        Me.Abgleich.TabIndex = 6
        Me.Abgleich.Text = "Abgleich"
        Me.Abgleich.UseVisualStyleBackColor = True
        '
        'Abbruch
        '
        Me.Abbruch.Location = New System.Drawing.Point(12, 153)
        Me.Abbruch.Name = "Abbruch"
        Me.Abbruch.Size = New System.Drawing.Size(75, 23)
        Me.Abbruch.TabIndex = 7
        Me.Abbruch.Text = "Abbruch"
        Me.Abbruch.UseVisualStyleBackColor = True
        '
        'Messung
        '
        Me.Messung.Location = New System.Drawing.Point(12, 74)
        Me.Messung.Name = "Messung"
        Me.Messung.Size = New System.Drawing.Size(75, 23)
        Me.Messung.TabIndex = 8
        Me.Messung.Text = "Messung"
        Me.Messung.UseVisualStyleBackColor = True
        '
        'ButStop
        '
        Me.ButStop.Location = New System.Drawing.Point(12, 102)
        Me.ButStop.Name = "ButStop"
        Me.ButStop.Size = New System.Drawing.Size(75, 23)
        Me.ButStop.TabIndex = 9
        Me.ButStop.Text = "Stop"
        Me.ButStop.UseVisualStyleBackColor = True
        '
        'TextBox3
        '
        Me.TextBox3.BackColor = System.Drawing.SystemColors.InactiveBorder
        Me.TextBox3.Font = New System.Drawing.Font("Arial", 48.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox3.ForeColor = System.Drawing.Color.Red
        Me.TextBox3.Location = New System.Drawing.Point(93, 74)
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TextBox3.Size = New System.Drawing.Size(240, 81)
        Me.TextBox3.TabIndex = 10
        '
        'Timer2
        '
        Me.Timer2.Interval = 200
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(8, 8)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DateiToolStripMenuItem, Me.HilfeToolStripMenuItem, Me.COMPortToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.MenuStrip1.Size = New System.Drawing.Size(345, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'DateiToolStripMenuItem
        '
        Me.DateiToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.BeendenToolStripMenuItem})
        Me.DateiToolStripMenuItem.Name = "DateiToolStripMenuItem"
        Me.DateiToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.DateiToolStripMenuItem.Text = "&Datei"
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(127, 22)
        Me.BeendenToolStripMenuItem.Text = "&Beenden"
        '
        'HilfeToolStripMenuItem
        '
        Me.HilfeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InfoToolStripMenuItem, Me.AnleitungToolStripMenuItem, Me.AboutToolStripMenuItem})
        Me.HilfeToolStripMenuItem.Name = "HilfeToolStripMenuItem"
        Me.HilfeToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.HilfeToolStripMenuItem.Text = "&Hilfe"
        '
        'InfoToolStripMenuItem
        '
        Me.InfoToolStripMenuItem.Name = "InfoToolStripMenuItem"
        Me.InfoToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.InfoToolStripMenuItem.Text = "Inf&o..."
        '
        'AnleitungToolStripMenuItem
        '
        Me.AnleitungToolStripMenuItem.Name = "AnleitungToolStripMenuItem"
        Me.AnleitungToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.AnleitungToolStripMenuItem.Text = "Anleitung"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(130, 22)
        Me.AboutToolStripMenuItem.Text = "About"
        '
        'COMPortToolStripMenuItem
        '
        Me.COMPortToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EinstellungenToolStripMenuItem})
        Me.COMPortToolStripMenuItem.Name = "COMPortToolStripMenuItem"
        Me.COMPortToolStripMenuItem.Size = New System.Drawing.Size(65, 20)
        Me.COMPortToolStripMenuItem.Text = "COM Port"
        '
        'EinstellungenToolStripMenuItem
        '
        Me.EinstellungenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.COM1ToolStripMenuItem, Me.COM2ToolStripMenuItem, Me.COM3ToolStripMenuItem, Me.COM4ToolStripMenuItem, Me.COM8ToolStripMenuItem})
        Me.EinstellungenToolStripMenuItem.Name = "EinstellungenToolStripMenuItem"
        Me.EinstellungenToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.EinstellungenToolStripMenuItem.Text = "Einstellungen"
        '
        'COM1ToolStripMenuItem
        '
        Me.COM1ToolStripMenuItem.Checked = True
        Me.COM1ToolStripMenuItem.CheckOnClick = True
        Me.COM1ToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.COM1ToolStripMenuItem.Name = "COM1ToolStripMenuItem"
        Me.COM1ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.COM1ToolStripMenuItem.Text = "COM1"
        '
        'COM2ToolStripMenuItem
        '
        Me.COM2ToolStripMenuItem.Name = "COM2ToolStripMenuItem"
        Me.COM2ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.COM2ToolStripMenuItem.Text = "COM2"
        '
        'COM3ToolStripMenuItem
        '
        Me.COM3ToolStripMenuItem.Name = "COM3ToolStripMenuItem"
        Me.COM3ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.COM3ToolStripMenuItem.Text = "COM3"
        '
        'COM4ToolStripMenuItem
        '
        Me.COM4ToolStripMenuItem.Name = "COM4ToolStripMenuItem"
        Me.COM4ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.COM4ToolStripMenuItem.Text = "COM4"
        '
        'COM8ToolStripMenuItem
        '
        Me.COM8ToolStripMenuItem.Name = "COM8ToolStripMenuItem"
        Me.COM8ToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.COM8ToolStripMenuItem.Text = "COM8"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Gainsboro
        Me.ClientSize = New System.Drawing.Size(345, 233)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.ButStop)
        Me.Controls.Add(Me.Messung)
        Me.Controls.Add(Me.Abbruch)
        Me.Controls.Add(Me.Abgleich)
        Me.Controls.Add(Me.Optionen)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Connect)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.Text = "MESLIB"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Connect As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Public WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents Optionen As System.Windows.Forms.Button
    Friend WithEvents Abgleich As System.Windows.Forms.Button
    Friend WithEvents Abbruch As System.Windows.Forms.Button
    Friend WithEvents Messung As System.Windows.Forms.Button
    Friend WithEvents ButStop As System.Windows.Forms.Button
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Timer2 As System.Windows.Forms.Timer
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents DateiToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HilfeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AnleitungToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents COMPortToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EinstellungenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents COM1ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents COM2ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents COM3ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents COM4ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents COM8ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem

End Class
End Namespace
