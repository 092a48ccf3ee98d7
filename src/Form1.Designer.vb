Partial Class Form1
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.file = New System.Windows.Forms.ToolStripMenuItem()
        Me.PLUErstellenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.pluOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.RezepterstellenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.rezeptOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.autoSave = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EndeToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.appEnd = New System.Windows.Forms.ToolStripMenuItem()
        Me.edit = New System.Windows.Forms.ToolStripMenuItem()
        Me.deletePLU = New System.Windows.Forms.ToolStripMenuItem()
        Me.deleteRecipe = New System.Windows.Forms.ToolStripMenuItem()
        Me.connection = New System.Windows.Forms.ToolStripMenuItem()
        Me.dataWriter = New System.Windows.Forms.ToolStripMenuItem()
        Me.transferTest = New System.Windows.Forms.ToolStripMenuItem()
        Me.McomportSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.AcomportSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.help = New System.Windows.Forms.ToolStripMenuItem()
        Me.userManual = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.InfoToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.CheckedListBox1 = New System.Windows.Forms.CheckedListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.deleteData = New System.Windows.Forms.ListBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.Button2 = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Location = New System.Drawing.Point(0, 24)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(784, 537)
        Me.DataGridView1.TabIndex = 0
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "CSV-Dateien (*.csv)|*.csv"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "csv"
        Me.SaveFileDialog1.Filter = "CSV-Dateien (*.csv)|*.csv"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.file, Me.edit, Me.connection, Me.help})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(784, 24)
        Me.MenuStrip1.TabIndex = 1
        '
        'file
        '
        Me.file.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PLUErstellenToolStripMenuItem, Me.pluOpen, Me.RezepterstellenToolStripMenuItem, Me.rezeptOpen, Me.autoSave, Me.SpeichernToolStripMenuItem, Me.EndeToolStripMenuItem1, Me.appEnd})
        Me.file.Name = "file"
        Me.file.Text = "Datei"
        '
        'PLUErstellenToolStripMenuItem
        '
        Me.PLUErstellenToolStripMenuItem.Name = "PLUErstellenToolStripMenuItem"
        Me.PLUErstellenToolStripMenuItem.Text = "PLU erstellen"
        '
        'pluOpen
        '
        Me.pluOpen.Name = "pluOpen"
        Me.pluOpen.Text = "PLU öffnen"
        '
        'RezepterstellenToolStripMenuItem
        '
        Me.RezepterstellenToolStripMenuItem.Name = "RezepterstellenToolStripMenuItem"
        Me.RezepterstellenToolStripMenuItem.Text = "Rezept erstellen"
        '
        'rezeptOpen
        '
        Me.rezeptOpen.Name = "rezeptOpen"
        Me.rezeptOpen.Text = "Rezept öffnen"
        '
        'autoSave
        '
        Me.autoSave.Name = "autoSave"
        Me.autoSave.Text = "Speichern"
        '
        'SpeichernToolStripMenuItem
        '
        Me.SpeichernToolStripMenuItem.Name = "SpeichernToolStripMenuItem"
        Me.SpeichernToolStripMenuItem.Text = "Speichern unter"
        '
        'EndeToolStripMenuItem1
        '
        Me.EndeToolStripMenuItem1.Name = "EndeToolStripMenuItem1"
        '
        'appEnd
        '
        Me.appEnd.Name = "appEnd"
        Me.appEnd.Text = "Beenden"
        '
        'edit
        '
        Me.edit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.deletePLU, Me.deleteRecipe})
        Me.edit.Name = "edit"
        Me.edit.Text = "Bearbeiten"
        '
        'deletePLU
        '
        Me.deletePLU.Name = "deletePLU"
        Me.deletePLU.Text = "PLU Speicher löschen"
        '
        'deleteRecipe
        '
        Me.deleteRecipe.Name = "deleteRecipe"
        Me.deleteRecipe.Text = "Rezept Speicher löschen"
        '
        'connection
        '
        Me.connection.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.dataWriter, Me.transferTest, Me.McomportSearch, Me.AcomportSearch})
        Me.connection.Name = "connection"
        Me.connection.Text = "Verbindung"
        '
        'dataWriter
        '
        Me.dataWriter.Name = "dataWriter"
        Me.dataWriter.Text = "Daten schreiben"
        '
        'transferTest
        '
        Me.transferTest.Name = "transferTest"
        Me.transferTest.Text = "Verbindung testen"
        '
        'McomportSearch
        '
        Me.McomportSearch.Name = "McomportSearch"
        Me.McomportSearch.Text = "Port manuell suchen"
        '
        'AcomportSearch
        '
        Me.AcomportSearch.Name = "AcomportSearch"
        Me.AcomportSearch.Text = "Port automatisch suchen"
        '
        'help
        '
        Me.help.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.userManual, Me.ToolStripSeparator2, Me.InfoToolStripMenuItem1})
        Me.help.Name = "help"
        Me.help.Text = "Hilfe"
        '
        'userManual
        '
        Me.userManual.Name = "userManual"
        Me.userManual.Text = "Bedienungsanleitung"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        '
        'InfoToolStripMenuItem1
        '
        Me.InfoToolStripMenuItem1.Name = "InfoToolStripMenuItem1"
        Me.InfoToolStripMenuItem1.Text = "Info"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(242, 260)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(300, 23)
        Me.ProgressBar1.TabIndex = 2
        Me.ProgressBar1.Visible = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(242, 240)
        Me.Label1.Name = "Label1"
        Me.Label1.TabIndex = 3
        Me.Label1.Visible = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(420, 180)
        Me.Label2.Name = "Label2"
        Me.Label2.TabIndex = 4
        '
        'PictureBox4
        '
        Me.PictureBox4.Location = New System.Drawing.Point(420, 40)
        Me.PictureBox4.Name = "PictureBox4"
        Me.PictureBox4.Size = New System.Drawing.Size(340, 130)
        Me.PictureBox4.TabIndex = 5
        Me.PictureBox4.TabStop = False
        '
        'CheckedListBox1
        '
        Me.CheckedListBox1.Location = New System.Drawing.Point(12, 40)
        Me.CheckedListBox1.Name = "CheckedListBox1"
        Me.CheckedListBox1.Size = New System.Drawing.Size(400, 124)
        Me.CheckedListBox1.TabIndex = 6
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.deleteData)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 300)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(560, 200)
        Me.GroupBox1.TabIndex = 7
        Me.GroupBox1.TabStop = False
        '
        'deleteData
        '
        Me.deleteData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.deleteData.Name = "deleteData"
        Me.deleteData.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton1)
        Me.GroupBox2.Controls.Add(Me.RadioButton2)
        Me.GroupBox2.Controls.Add(Me.RadioButton3)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 150)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(380, 110)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Einheiten"
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(15, 25)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.TabIndex = 0
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "(g) Gramm"
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(15, 50)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.Text = "(kg) Kilogramm"
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(15, 75)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.TabIndex = 2
        Me.RadioButton3.Text = "(lb) Pfund"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RadioButton4)
        Me.GroupBox3.Controls.Add(Me.RadioButton5)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 40)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(380, 90)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Auswahl der Waage"
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Checked = True
        Me.RadioButton4.Location = New System.Drawing.Point(15, 25)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.TabIndex = 0
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "KOMPAKTWAAGE STANDARD"
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(15, 55)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.TabIndex = 1
        Me.RadioButton5.Text = "KOMPAKTWAAGE PROFESSIONAL"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(12, 280)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(100, 30)
        Me.Button2.TabIndex = 10
        Me.Button2.Text = "OK"
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.CheckedListBox1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.PictureBox4)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "Form1"
        Me.Text = "PLU"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents file As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pluOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents edit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents connection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents dataWriter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Friend WithEvents help As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InfoToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EndeToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents appEnd As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents transferTest As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents McomportSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents rezeptOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox4 As System.Windows.Forms.PictureBox
    Friend WithEvents CheckedListBox1 As System.Windows.Forms.CheckedListBox
    Friend WithEvents AcomportSearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PLUErstellenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RezepterstellenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpeichernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents deleteData As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents autoSave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents userManual As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents deletePLU As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents deleteRecipe As System.Windows.Forms.ToolStripMenuItem

    Public Event CellMouseClick As System.Windows.Forms.DataGridViewCellMouseEventHandler
End Class
