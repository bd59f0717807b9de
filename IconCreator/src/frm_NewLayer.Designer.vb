<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_NewLayer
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
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxPNG = New System.Windows.Forms.CheckBox()
        Me.RadioButtonSize16 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSize24 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSize32 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSize48 = New System.Windows.Forms.RadioButton()
        Me.RadioButtonSize256 = New System.Windows.Forms.RadioButton()
        Me.ButtonOK = New System.Windows.Forms.Button()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.GroupBoxFarben = New System.Windows.Forms.GroupBox()
        Me.RadioButtonFarben4Bit = New System.Windows.Forms.RadioButton()
        Me.RadioButtonFarben8Bit = New System.Windows.Forms.RadioButton()
        Me.RadioButtonFarben32Bit = New System.Windows.Forms.RadioButton()
        Me.CheckBoxAktuellesBild = New System.Windows.Forms.CheckBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBoxFarben.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxPNG)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSize16)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSize24)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSize32)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSize48)
        Me.GroupBox1.Controls.Add(Me.RadioButtonSize256)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(147, 91)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Größe"
        '
        'CheckBoxPNG
        '
        Me.CheckBoxPNG.AutoSize = True
        Me.CheckBoxPNG.Location = New System.Drawing.Point(81, 20)
        Me.CheckBoxPNG.Name = "CheckBoxPNG"
        Me.CheckBoxPNG.Size = New System.Drawing.Size(49, 17)
        Me.CheckBoxPNG.TabIndex = 7
        Me.CheckBoxPNG.Text = "PNG"
        Me.CheckBoxPNG.UseVisualStyleBackColor = True
        '
        'RadioButtonSize16
        '
        Me.RadioButtonSize16.AutoSize = True
        Me.RadioButtonSize16.Location = New System.Drawing.Point(81, 65)
        Me.RadioButtonSize16.Name = "RadioButtonSize16"
        Me.RadioButtonSize16.Size = New System.Drawing.Size(60, 17)
        Me.RadioButtonSize16.TabIndex = 4
        Me.RadioButtonSize16.TabStop = True
        Me.RadioButtonSize16.Text = "16 x 16"
        Me.RadioButtonSize16.UseVisualStyleBackColor = True
        '
        'RadioButtonSize24
        '
        Me.RadioButtonSize24.AutoSize = True
        Me.RadioButtonSize24.Location = New System.Drawing.Point(81, 42)
        Me.RadioButtonSize24.Name = "RadioButtonSize24"
        Me.RadioButtonSize24.Size = New System.Drawing.Size(60, 17)
        Me.RadioButtonSize24.TabIndex = 3
        Me.RadioButtonSize24.TabStop = True
        Me.RadioButtonSize24.Text = "24 x 24"
        Me.RadioButtonSize24.UseVisualStyleBackColor = True
        '
        'RadioButtonSize32
        '
        Me.RadioButtonSize32.AutoSize = True
        Me.RadioButtonSize32.Location = New System.Drawing.Point(6, 65)
        Me.RadioButtonSize32.Name = "RadioButtonSize32"
        Me.RadioButtonSize32.Size = New System.Drawing.Size(60, 17)
        Me.RadioButtonSize32.TabIndex = 2
        Me.RadioButtonSize32.TabStop = True
        Me.RadioButtonSize32.Text = "32 x 32"
        Me.RadioButtonSize32.UseVisualStyleBackColor = True
        '
        'RadioButtonSize48
        '
        Me.RadioButtonSize48.AutoSize = True
        Me.RadioButtonSize48.Location = New System.Drawing.Point(6, 42)
        Me.RadioButtonSize48.Name = "RadioButtonSize48"
        Me.RadioButtonSize48.Size = New System.Drawing.Size(60, 17)
        Me.RadioButtonSize48.TabIndex = 1
        Me.RadioButtonSize48.TabStop = True
        Me.RadioButtonSize48.Text = "48 x 48"
        Me.RadioButtonSize48.UseVisualStyleBackColor = True
        '
        'RadioButtonSize256
        '
        Me.RadioButtonSize256.AutoSize = True
        Me.RadioButtonSize256.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonSize256.Name = "RadioButtonSize256"
        Me.RadioButtonSize256.Size = New System.Drawing.Size(72, 17)
        Me.RadioButtonSize256.TabIndex = 0
        Me.RadioButtonSize256.TabStop = True
        Me.RadioButtonSize256.Text = "256 x 256"
        Me.RadioButtonSize256.UseVisualStyleBackColor = True
        '
        'ButtonOK
        '
        Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonOK.Location = New System.Drawing.Point(217, 138)
        Me.ButtonOK.Name = "ButtonOK"
        Me.ButtonOK.Size = New System.Drawing.Size(75, 23)
        Me.ButtonOK.TabIndex = 3
        Me.ButtonOK.Text = "OK"
        Me.ButtonOK.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.ButtonCancel.Location = New System.Drawing.Point(136, 138)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(75, 23)
        Me.ButtonCancel.TabIndex = 5
        Me.ButtonCancel.Text = "Abbrechen"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'GroupBoxFarben
        '
        Me.GroupBoxFarben.Controls.Add(Me.RadioButtonFarben4Bit)
        Me.GroupBoxFarben.Controls.Add(Me.RadioButtonFarben8Bit)
        Me.GroupBoxFarben.Controls.Add(Me.RadioButtonFarben32Bit)
        Me.GroupBoxFarben.Location = New System.Drawing.Point(165, 12)
        Me.GroupBoxFarben.Name = "GroupBoxFarben"
        Me.GroupBoxFarben.Size = New System.Drawing.Size(127, 91)
        Me.GroupBoxFarben.TabIndex = 6
        Me.GroupBoxFarben.TabStop = False
        Me.GroupBoxFarben.Text = "Farben"
        '
        'RadioButtonFarben4Bit
        '
        Me.RadioButtonFarben4Bit.AutoSize = True
        Me.RadioButtonFarben4Bit.Location = New System.Drawing.Point(6, 65)
        Me.RadioButtonFarben4Bit.Name = "RadioButtonFarben4Bit"
        Me.RadioButtonFarben4Bit.Size = New System.Drawing.Size(67, 17)
        Me.RadioButtonFarben4Bit.TabIndex = 3
        Me.RadioButtonFarben4Bit.TabStop = True
        Me.RadioButtonFarben4Bit.Text = "16 (4 Bit)"
        Me.RadioButtonFarben4Bit.UseVisualStyleBackColor = True
        '
        'RadioButtonFarben8Bit
        '
        Me.RadioButtonFarben8Bit.AutoSize = True
        Me.RadioButtonFarben8Bit.Location = New System.Drawing.Point(6, 42)
        Me.RadioButtonFarben8Bit.Name = "RadioButtonFarben8Bit"
        Me.RadioButtonFarben8Bit.Size = New System.Drawing.Size(73, 17)
        Me.RadioButtonFarben8Bit.TabIndex = 2
        Me.RadioButtonFarben8Bit.TabStop = True
        Me.RadioButtonFarben8Bit.Text = "256 (8 Bit)"
        Me.RadioButtonFarben8Bit.UseVisualStyleBackColor = True
        '
        'RadioButtonFarben32Bit
        '
        Me.RadioButtonFarben32Bit.AutoSize = True
        Me.RadioButtonFarben32Bit.Location = New System.Drawing.Point(6, 19)
        Me.RadioButtonFarben32Bit.Name = "RadioButtonFarben32Bit"
        Me.RadioButtonFarben32Bit.Size = New System.Drawing.Size(75, 17)
        Me.RadioButtonFarben32Bit.TabIndex = 0
        Me.RadioButtonFarben32Bit.TabStop = True
        Me.RadioButtonFarben32Bit.Text = "XP (32 Bit)"
        Me.RadioButtonFarben32Bit.UseVisualStyleBackColor = True
        '
        'CheckBoxAktuellesBild
        '
        Me.CheckBoxAktuellesBild.Location = New System.Drawing.Point(18, 130)
        Me.CheckBoxAktuellesBild.Name = "CheckBoxAktuellesBild"
        Me.CheckBoxAktuellesBild.Size = New System.Drawing.Size(98, 31)
        Me.CheckBoxAktuellesBild.TabIndex = 7
        Me.CheckBoxAktuellesBild.Text = "aktuelles Bild als Grundlage"
        Me.CheckBoxAktuellesBild.UseVisualStyleBackColor = True
        '
        'frm_NewLayer
        '
        Me.AcceptButton = Me.ButtonOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.ButtonCancel
        Me.ClientSize = New System.Drawing.Size(304, 173)
        Me.Controls.Add(Me.CheckBoxAktuellesBild)
        Me.Controls.Add(Me.GroupBoxFarben)
        Me.Controls.Add(Me.ButtonCancel)
        Me.Controls.Add(Me.ButtonOK)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(310, 199)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(310, 199)
        Me.Name = "frm_NewLayer"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Neues Bildformat anlegen"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBoxFarben.ResumeLayout(False)
        Me.GroupBoxFarben.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonSize24 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSize32 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSize48 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSize256 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonSize16 As System.Windows.Forms.RadioButton
    Friend WithEvents ButtonOK As System.Windows.Forms.Button
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents GroupBoxFarben As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButtonFarben8Bit As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonFarben32Bit As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxPNG As System.Windows.Forms.CheckBox
    Friend WithEvents RadioButtonFarben4Bit As System.Windows.Forms.RadioButton
    Friend WithEvents CheckBoxAktuellesBild As System.Windows.Forms.CheckBox
End Class
