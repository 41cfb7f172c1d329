<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEinstellungen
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

    'Hinweis: Die Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEinstellungen))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmdDeleteLokKat = New System.Windows.Forms.Button()
        Me.numLokKategorie = New System.Windows.Forms.NumericUpDown()
        Me.cmdAddLokKat = New System.Windows.Forms.Button()
        Me.numLokNummer = New System.Windows.Forms.NumericUpDown()
        Me.cboLokKategorien = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmdSchließen = New System.Windows.Forms.Button()
        Me.cmdSpeichern = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.numLokKategorie, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numLokNummer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmdDeleteLokKat)
        Me.GroupBox1.Controls.Add(Me.numLokKategorie)
        Me.GroupBox1.Controls.Add(Me.cmdAddLokKat)
        Me.GroupBox1.Controls.Add(Me.numLokNummer)
        Me.GroupBox1.Controls.Add(Me.cboLokKategorien)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(322, 72)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Lok-Kategorien"
        '
        'cmdDeleteLokKat
        '
        Me.cmdDeleteLokKat.Location = New System.Drawing.Point(294, 18)
        Me.cmdDeleteLokKat.Name = "cmdDeleteLokKat"
        Me.cmdDeleteLokKat.Size = New System.Drawing.Size(22, 21)
        Me.cmdDeleteLokKat.TabIndex = 14
        Me.cmdDeleteLokKat.Text = "-"
        Me.cmdDeleteLokKat.UseVisualStyleBackColor = True
        '
        'numLokKategorie
        '
        Me.numLokKategorie.Location = New System.Drawing.Point(243, 46)
        Me.numLokKategorie.Maximum = New Decimal(New Integer() {1000, 0, 0, 0})
        Me.numLokKategorie.Name = "numLokKategorie"
        Me.numLokKategorie.Size = New System.Drawing.Size(73, 20)
        Me.numLokKategorie.TabIndex = 5
        Me.numLokKategorie.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'cmdAddLokKat
        '
        Me.cmdAddLokKat.Location = New System.Drawing.Point(266, 18)
        Me.cmdAddLokKat.Name = "cmdAddLokKat"
        Me.cmdAddLokKat.Size = New System.Drawing.Size(22, 21)
        Me.cmdAddLokKat.TabIndex = 13
        Me.cmdAddLokKat.Text = "+"
        Me.cmdAddLokKat.UseVisualStyleBackColor = True
        '
        'numLokNummer
        '
        Me.numLokNummer.Location = New System.Drawing.Point(95, 44)
        Me.numLokNummer.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.numLokNummer.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numLokNummer.Name = "numLokNummer"
        Me.numLokNummer.Size = New System.Drawing.Size(70, 20)
        Me.numLokNummer.TabIndex = 4
        Me.numLokNummer.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.numLokNummer.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cboLokKategorien
        '
        Me.cboLokKategorien.FormattingEnabled = True
        Me.cboLokKategorien.Location = New System.Drawing.Point(10, 19)
        Me.cboLokKategorien.Name = "cboLokKategorien"
        Me.cboLokKategorien.Size = New System.Drawing.Size(250, 21)
        Me.cboLokKategorien.TabIndex = 12
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(171, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(66, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "KategorieID:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 46)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(67, 13)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "LokNummer:"
        '
        'cmdSchließen
        '
        Me.cmdSchließen.Location = New System.Drawing.Point(165, 90)
        Me.cmdSchließen.Name = "cmdSchließen"
        Me.cmdSchließen.Size = New System.Drawing.Size(169, 23)
        Me.cmdSchließen.TabIndex = 7
        Me.cmdSchließen.Text = "Schließen"
        Me.cmdSchließen.UseVisualStyleBackColor = True
        '
        'cmdSpeichern
        '
        Me.cmdSpeichern.Location = New System.Drawing.Point(12, 90)
        Me.cmdSpeichern.Name = "cmdSpeichern"
        Me.cmdSpeichern.Size = New System.Drawing.Size(147, 23)
        Me.cmdSpeichern.TabIndex = 8
        Me.cmdSpeichern.Text = "Speichern"
        Me.cmdSpeichern.UseVisualStyleBackColor = True
        '
        'frmEinstellungen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(346, 127)
        Me.Controls.Add(Me.cmdSpeichern)
        Me.Controls.Add(Me.cmdSchließen)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmEinstellungen"
        Me.Text = "X10RailRoad.NET - Einstellungen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.numLokKategorie, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numLokNummer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents numLokKategorie As System.Windows.Forms.NumericUpDown
    Friend WithEvents numLokNummer As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmdDeleteLokKat As System.Windows.Forms.Button
    Friend WithEvents cmdAddLokKat As System.Windows.Forms.Button
    Friend WithEvents cboLokKategorien As System.Windows.Forms.ComboBox
    Friend WithEvents cmdSchließen As System.Windows.Forms.Button
    Friend WithEvents cmdSpeichern As System.Windows.Forms.Button

End Class
