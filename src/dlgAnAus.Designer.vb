<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class dlgAnAus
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
        Me.OK_Button = New System.Windows.Forms.Button
        Me.Cancel_Button = New System.Windows.Forms.Button
        Me.optEinschalten = New System.Windows.Forms.RadioButton
        Me.optAusschalten = New System.Windows.Forms.RadioButton
        Me.optUmschalten = New System.Windows.Forms.RadioButton
        Me.SuspendLayout()
        '
        'OK_Button
        '
        Me.OK_Button.Location = New System.Drawing.Point(12, 83)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(79, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "OK"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(12, 112)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(79, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Abbrechen"
        '
        'optEinschalten
        '
        Me.optEinschalten.AutoSize = True
        Me.optEinschalten.Location = New System.Drawing.Point(12, 12)
        Me.optEinschalten.Name = "optEinschalten"
        Me.optEinschalten.Size = New System.Drawing.Size(80, 17)
        Me.optEinschalten.TabIndex = 1
        Me.optEinschalten.TabStop = True
        Me.optEinschalten.Text = "&Einschalten"
        Me.optEinschalten.UseVisualStyleBackColor = True
        '
        'optAusschalten
        '
        Me.optAusschalten.AutoSize = True
        Me.optAusschalten.Location = New System.Drawing.Point(12, 35)
        Me.optAusschalten.Name = "optAusschalten"
        Me.optAusschalten.Size = New System.Drawing.Size(83, 17)
        Me.optAusschalten.TabIndex = 2
        Me.optAusschalten.TabStop = True
        Me.optAusschalten.Text = "&Ausschalten"
        Me.optAusschalten.UseVisualStyleBackColor = True
        '
        'optUmschalten
        '
        Me.optUmschalten.AutoSize = True
        Me.optUmschalten.Checked = True
        Me.optUmschalten.Location = New System.Drawing.Point(12, 58)
        Me.optUmschalten.Name = "optUmschalten"
        Me.optUmschalten.Size = New System.Drawing.Size(81, 17)
        Me.optUmschalten.TabIndex = 3
        Me.optUmschalten.TabStop = True
        Me.optUmschalten.Text = "&Umschalten"
        Me.optUmschalten.UseVisualStyleBackColor = True
        '
        'dlgAnAus
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(103, 147)
        Me.Controls.Add(Me.Cancel_Button)
        Me.Controls.Add(Me.OK_Button)
        Me.Controls.Add(Me.optUmschalten)
        Me.Controls.Add(Me.optAusschalten)
        Me.Controls.Add(Me.optEinschalten)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "dlgAnAus"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Modus"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents optEinschalten As System.Windows.Forms.RadioButton
    Friend WithEvents optAusschalten As System.Windows.Forms.RadioButton
    Friend WithEvents optUmschalten As System.Windows.Forms.RadioButton

End Class
