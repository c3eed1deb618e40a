<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TB_Path = New System.Windows.Forms.TextBox()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.LStatus = New System.Windows.Forms.Label()
        Me.BOrdnerOeffnen = New System.Windows.Forms.Button()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.SpracheToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeutschToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnglishToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FrenchToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.QRCodeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NeuenQRCodeErzeugenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HilfeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WwwitcodedeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InfoÜberMediaTransporterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Location = New System.Drawing.Point(13, 175)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(458, 349)
        Me.PictureBox1.TabIndex = 2
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(10, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(250, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Tag = "Bitte wähle einen Speicherort auf diesem Computer."
        Me.Label1.Text = "Bitte wähle einen Speicherort auf diesem Computer."
        '
        'TB_Path
        '
        Me.TB_Path.Location = New System.Drawing.Point(13, 69)
        Me.TB_Path.Name = "TB_Path"
        Me.TB_Path.Size = New System.Drawing.Size(320, 20)
        Me.TB_Path.TabIndex = 4
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(339, 64)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(129, 30)
        Me.Button1.TabIndex = 5
        Me.Button1.Tag = "Ordner auswählen"
        Me.Button1.Text = "Ordner auswählen"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(13, 133)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(455, 39)
        Me.Label2.TabIndex = 6
        Me.Label2.Tag = "Alle Bilder und Videos ihres Smartphones werden in diesem Verzeichnis gespeichert" &
    ". Scanne einfach mit unserer App diesen Barcode und die Verbindung wird automati" &
    "sch eingerichtet."
        Me.Label2.Text = "Alle Bilder und Videos ihres Smartphones werden in diesem Verzeichnis gespeichert. Sca" &
    "nne einfach mit unserer App diesen Barcode und die Verbindung wird automatisch e" &
    "ingerichtet."
        '
        'Timer1
        '
        '
        'LStatus
        '
        Me.LStatus.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LStatus.Location = New System.Drawing.Point(-1, 536)
        Me.LStatus.Name = "LStatus"
        Me.LStatus.Size = New System.Drawing.Size(485, 65)
        Me.LStatus.TabIndex = 7
        Me.LStatus.Text = "Label3"
        Me.LStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BOrdnerOeffnen
        '
        Me.BOrdnerOeffnen.Location = New System.Drawing.Point(339, 100)
        Me.BOrdnerOeffnen.Name = "BOrdnerOeffnen"
        Me.BOrdnerOeffnen.Size = New System.Drawing.Size(129, 30)
        Me.BOrdnerOeffnen.TabIndex = 9
        Me.BOrdnerOeffnen.Tag = "Ordner öffnen"
        Me.BOrdnerOeffnen.Text = "Ordner öffnen"
        Me.BOrdnerOeffnen.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpracheToolStripMenuItem, Me.QRCodeToolStripMenuItem, Me.HilfeToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(484, 24)
        Me.MenuStrip1.TabIndex = 11
        Me.MenuStrip1.Text = "MS1"
        '
        'SpracheToolStripMenuItem
        '
        Me.SpracheToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DeutschToolStripMenuItem, Me.EnglishToolStripMenuItem, Me.FrenchToolStripMenuItem})
        Me.SpracheToolStripMenuItem.Name = "SpracheToolStripMenuItem"
        Me.SpracheToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.SpracheToolStripMenuItem.Tag = "Sprache"
        Me.SpracheToolStripMenuItem.Text = "Sprache"
        '
        'DeutschToolStripMenuItem
        '
        Me.DeutschToolStripMenuItem.Name = "DeutschToolStripMenuItem"
        Me.DeutschToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.DeutschToolStripMenuItem.Tag = "Deutsch"
        Me.DeutschToolStripMenuItem.Text = "Deutsch"
        '
        'EnglishToolStripMenuItem
        '
        Me.EnglishToolStripMenuItem.Name = "EnglishToolStripMenuItem"
        Me.EnglishToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.EnglishToolStripMenuItem.Tag = "Englisch"
        Me.EnglishToolStripMenuItem.Text = "Englisch"
        '
        'FrenchToolStripMenuItem
        '
        Me.FrenchToolStripMenuItem.Name = "FrenchToolStripMenuItem"
        Me.FrenchToolStripMenuItem.Size = New System.Drawing.Size(135, 22)
        Me.FrenchToolStripMenuItem.Tag = "Französisch"
        Me.FrenchToolStripMenuItem.Text = "Französisch"
        '
        'QRCodeToolStripMenuItem
        '
        Me.QRCodeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuenQRCodeErzeugenToolStripMenuItem})
        Me.QRCodeToolStripMenuItem.Name = "QRCodeToolStripMenuItem"
        Me.QRCodeToolStripMenuItem.Size = New System.Drawing.Size(63, 20)
        Me.QRCodeToolStripMenuItem.Text = "QRCode"
        '
        'NeuenQRCodeErzeugenToolStripMenuItem
        '
        Me.NeuenQRCodeErzeugenToolStripMenuItem.Name = "NeuenQRCodeErzeugenToolStripMenuItem"
        Me.NeuenQRCodeErzeugenToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.NeuenQRCodeErzeugenToolStripMenuItem.Tag = "neuen QRCode erzeugen"
        Me.NeuenQRCodeErzeugenToolStripMenuItem.Text = "neuen QRCode erzeugen"
        '
        'HilfeToolStripMenuItem
        '
        Me.HilfeToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.WwwitcodedeToolStripMenuItem, Me.InfoÜberMediaTransporterToolStripMenuItem})
        Me.HilfeToolStripMenuItem.Name = "HilfeToolStripMenuItem"
        Me.HilfeToolStripMenuItem.Size = New System.Drawing.Size(44, 20)
        Me.HilfeToolStripMenuItem.Tag = "Hilfe"
        Me.HilfeToolStripMenuItem.Text = "Hilfe"
        '
        'WwwitcodedeToolStripMenuItem
        '
        Me.WwwitcodedeToolStripMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.WwwitcodedeToolStripMenuItem.ForeColor = System.Drawing.Color.Blue
        Me.WwwitcodedeToolStripMenuItem.Name = "WwwitcodedeToolStripMenuItem"
        Me.WwwitcodedeToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.WwwitcodedeToolStripMenuItem.Text = "www.vendor.example"
        '
        'InfoÜberMediaTransporterToolStripMenuItem
        '
        Me.InfoÜberMediaTransporterToolStripMenuItem.Name = "InfoÜberMediaTransporterToolStripMenuItem"
        Me.InfoÜberMediaTransporterToolStripMenuItem.Size = New System.Drawing.Size(223, 22)
        Me.InfoÜberMediaTransporterToolStripMenuItem.Tag = "Info über myoop"
        Me.InfoÜberMediaTransporterToolStripMenuItem.Text = "Info über myoop"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 610)
        Me.Controls.Add(Me.BOrdnerOeffnen)
        Me.Controls.Add(Me.LStatus)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TB_Path)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "myoop - Version 1.0.7"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TB_Path As TextBox
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents Button1 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents Timer1 As Timer
    Friend WithEvents LStatus As Label
    Friend WithEvents BOrdnerOeffnen As Button
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents SpracheToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents DeutschToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents EnglishToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents FrenchToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QRCodeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NeuenQRCodeErzeugenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HilfeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents WwwitcodedeToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents InfoÜberMediaTransporterToolStripMenuItem As ToolStripMenuItem
End Class
