<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Options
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
        Me.ColorWheelProfessionalTableControl1 = New Ctls.ColorWheelProfessionalTableControl
        Me.CheckBoxTransparent = New System.Windows.Forms.CheckBox
        Me.ButtonGifBackColor = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.ButtonRegister = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'ColorWheelProfessionalTableControl1
        '
        Me.ColorWheelProfessionalTableControl1.Hue = 0
        Me.ColorWheelProfessionalTableControl1.Location = New System.Drawing.Point(18, 25)
        Me.ColorWheelProfessionalTableControl1.MinimumSize = New System.Drawing.Size(158, 158)
        Me.ColorWheelProfessionalTableControl1.Name = "ColorWheelProfessionalTableControl1"
        Me.ColorWheelProfessionalTableControl1.Size = New System.Drawing.Size(158, 158)
        Me.ColorWheelProfessionalTableControl1.StretchFactor = New Decimal(New Integer() {0, 0, 0, 0})
        Me.ColorWheelProfessionalTableControl1.TabIndex = 11
        Me.ColorWheelProfessionalTableControl1.Text = "ColorWheelProfessionalTableControl1"
        '
        'CheckBoxTransparent
        '
        Me.CheckBoxTransparent.AutoSize = True
        Me.CheckBoxTransparent.Location = New System.Drawing.Point(30, 214)
        Me.CheckBoxTransparent.Name = "CheckBoxTransparent"
        Me.CheckBoxTransparent.Size = New System.Drawing.Size(83, 17)
        Me.CheckBoxTransparent.TabIndex = 2
        Me.CheckBoxTransparent.Text = "Transparent"
        Me.CheckBoxTransparent.UseVisualStyleBackColor = True
        '
        'ButtonGifBackColor
        '
        Me.ButtonGifBackColor.Image = My.Resources.TranspButton
        Me.ButtonGifBackColor.Location = New System.Drawing.Point(148, 196)
        Me.ButtonGifBackColor.Name = "ButtonGifBackColor"
        Me.ButtonGifBackColor.Size = New System.Drawing.Size(28, 28)
        Me.ButtonGifBackColor.TabIndex = 0
        Me.ButtonGifBackColor.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(92, 13)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Hintergrundfarben"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(21, 198)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(118, 13)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Transparenz-Basisfarbe"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(21, 249)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(118, 13)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "Anwendung registrieren"
        '
        'ButtonRegister
        '
        Me.ButtonRegister.Image = My.Resources.install
        Me.ButtonRegister.Location = New System.Drawing.Point(148, 249)
        Me.ButtonRegister.Name = "ButtonRegister"
        Me.ButtonRegister.Size = New System.Drawing.Size(28, 28)
        Me.ButtonRegister.TabIndex = 17
        Me.ButtonRegister.UseVisualStyleBackColor = True
        '
        'frm_Options
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(198, 290)
        Me.ControlBox = False
        Me.Controls.Add(Me.ButtonRegister)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.CheckBoxTransparent)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ColorWheelProfessionalTableControl1)
        Me.Controls.Add(Me.ButtonGifBackColor)
        Me.Controls.Add(Me.Label2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Options"
        Me.ShowInTaskbar = False
        Me.Text = "frm_Options"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ColorWheelProfessionalTableControl1 As Ctls.ColorWheelProfessionalTableControl
    Friend WithEvents ButtonGifBackColor As System.Windows.Forms.Button
    Friend WithEvents CheckBoxTransparent As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ButtonRegister As System.Windows.Forms.Button
End Class
