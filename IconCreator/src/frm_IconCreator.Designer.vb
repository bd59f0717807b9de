<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_IconCreator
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frm_IconCreator))
        Me.RenderedStatusStrip1 = New Ctls.RenderedStatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.RenderedToolStrip1 = New Ctls.RenderedToolStrip()
        Me.ToolStripDropDownButtonDatei = New System.Windows.Forms.ToolStripDropDownButton()
        Me.NeuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ÖffnenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AutoIconNeuToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator()
        Me.SpeichernToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SpeichernunterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.SchließenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.BeendenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonUndo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRedo = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButtonIcon = New System.Windows.Forms.ToolStripDropDownButton()
        Me.NeuesBildToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BildLöschenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator()
        Me.BildExportierenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonHintergrundfarbe = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripDropDownButtonFenster = New System.Windows.Forms.ToolStripDropDownButton()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.IconListControl1 = New IconCreator.IconListControl()
        Me.RenderedToolStrip2 = New Ctls.RenderedToolStrip()
        Me.ToolStripButtonAddImage = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonRemoveImage = New System.Windows.Forms.ToolStripButton()
        Me.BitmapPainter1 = New Ctls.BitmapPainter()
        Me.RenderedStatusStrip1.SuspendLayout()
        Me.RenderedToolStrip1.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.RenderedToolStrip2.SuspendLayout()
        Me.SuspendLayout()
        '
        'RenderedStatusStrip1
        '
        Me.RenderedStatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1})
        Me.RenderedStatusStrip1.Location = New System.Drawing.Point(0, 293)
        Me.RenderedStatusStrip1.Name = "RenderedStatusStrip1"
        Me.RenderedStatusStrip1.Size = New System.Drawing.Size(451, 22)
        Me.RenderedStatusStrip1.TabIndex = 0
        Me.RenderedStatusStrip1.Text = "RenderedStatusStrip1"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(0, 17)
        '
        'RenderedToolStrip1
        '
        Me.RenderedToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButtonDatei, Me.ToolStripSeparator1, Me.ToolStripButtonUndo, Me.ToolStripButtonRedo, Me.ToolStripSeparator2, Me.ToolStripDropDownButtonIcon, Me.ToolStripSeparator3, Me.ToolStripButtonHintergrundfarbe, Me.ToolStripSeparator5, Me.ToolStripDropDownButtonFenster})
        Me.RenderedToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.RenderedToolStrip1.Name = "RenderedToolStrip1"
        Me.RenderedToolStrip1.Size = New System.Drawing.Size(451, 25)
        Me.RenderedToolStrip1.TabIndex = 1
        Me.RenderedToolStrip1.Text = "RenderedToolStrip1"
        '
        'ToolStripDropDownButtonDatei
        '
        Me.ToolStripDropDownButtonDatei.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButtonDatei.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuToolStripMenuItem, Me.ÖffnenToolStripMenuItem, Me.ToolStripMenuItem1, Me.AutoIconNeuToolStripMenuItem, Me.ToolStripMenuItem5, Me.SpeichernToolStripMenuItem, Me.SpeichernunterToolStripMenuItem, Me.ToolStripMenuItem2, Me.SchließenToolStripMenuItem, Me.ToolStripMenuItem3, Me.BeendenToolStripMenuItem})
        Me.ToolStripDropDownButtonDatei.Image = CType(resources.GetObject("ToolStripDropDownButtonDatei.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonDatei.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonDatei.Name = "ToolStripDropDownButtonDatei"
        Me.ToolStripDropDownButtonDatei.Size = New System.Drawing.Size(47, 22)
        Me.ToolStripDropDownButtonDatei.Text = "&Datei"
        '
        'NeuToolStripMenuItem
        '
        Me.NeuToolStripMenuItem.Name = "NeuToolStripMenuItem"
        Me.NeuToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.NeuToolStripMenuItem.Text = "&Neu"
        '
        'ÖffnenToolStripMenuItem
        '
        Me.ÖffnenToolStripMenuItem.Image = My.Resources.Resources.openHS
        Me.ÖffnenToolStripMenuItem.Name = "ÖffnenToolStripMenuItem"
        Me.ÖffnenToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.ÖffnenToolStripMenuItem.Text = "Ö&ffnen"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(154, 6)
        '
        'AutoIconNeuToolStripMenuItem
        '
        Me.AutoIconNeuToolStripMenuItem.Name = "AutoIconNeuToolStripMenuItem"
        Me.AutoIconNeuToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.AutoIconNeuToolStripMenuItem.Text = "&AutoIcon neu"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(154, 6)
        '
        'SpeichernToolStripMenuItem
        '
        Me.SpeichernToolStripMenuItem.Image = My.Resources.Resources.saveHS
        Me.SpeichernToolStripMenuItem.Name = "SpeichernToolStripMenuItem"
        Me.SpeichernToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.SpeichernToolStripMenuItem.Text = "&Speichern"
        '
        'SpeichernunterToolStripMenuItem
        '
        Me.SpeichernunterToolStripMenuItem.Name = "SpeichernunterToolStripMenuItem"
        Me.SpeichernunterToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.SpeichernunterToolStripMenuItem.Text = "Speichern &unter"
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(154, 6)
        '
        'SchließenToolStripMenuItem
        '
        Me.SchließenToolStripMenuItem.Name = "SchließenToolStripMenuItem"
        Me.SchließenToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.SchließenToolStripMenuItem.Text = "S&chließen"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(154, 6)
        '
        'BeendenToolStripMenuItem
        '
        Me.BeendenToolStripMenuItem.Name = "BeendenToolStripMenuItem"
        Me.BeendenToolStripMenuItem.Size = New System.Drawing.Size(157, 22)
        Me.BeendenToolStripMenuItem.Text = "&Beenden"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonUndo
        '
        Me.ToolStripButtonUndo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonUndo.Enabled = False
        Me.ToolStripButtonUndo.Image = My.Resources.Resources.Edit_UndoHS
        Me.ToolStripButtonUndo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonUndo.Name = "ToolStripButtonUndo"
        Me.ToolStripButtonUndo.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonUndo.Text = "Undo"
        '
        'ToolStripButtonRedo
        '
        Me.ToolStripButtonRedo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRedo.Enabled = False
        Me.ToolStripButtonRedo.Image = My.Resources.Resources.Edit_RedoHS
        Me.ToolStripButtonRedo.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRedo.Name = "ToolStripButtonRedo"
        Me.ToolStripButtonRedo.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonRedo.Text = "Redo"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripDropDownButtonIcon
        '
        Me.ToolStripDropDownButtonIcon.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButtonIcon.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NeuesBildToolStripMenuItem, Me.BildLöschenToolStripMenuItem, Me.ToolStripMenuItem4, Me.BildExportierenToolStripMenuItem})
        Me.ToolStripDropDownButtonIcon.Image = CType(resources.GetObject("ToolStripDropDownButtonIcon.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonIcon.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonIcon.Name = "ToolStripDropDownButtonIcon"
        Me.ToolStripDropDownButtonIcon.Size = New System.Drawing.Size(43, 22)
        Me.ToolStripDropDownButtonIcon.Text = "&Icon"
        '
        'NeuesBildToolStripMenuItem
        '
        Me.NeuesBildToolStripMenuItem.Image = My.Resources.Resources.add_16
        Me.NeuesBildToolStripMenuItem.Name = "NeuesBildToolStripMenuItem"
        Me.NeuesBildToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.NeuesBildToolStripMenuItem.Text = "&Neues Bild"
        '
        'BildLöschenToolStripMenuItem
        '
        Me.BildLöschenToolStripMenuItem.Enabled = False
        Me.BildLöschenToolStripMenuItem.Image = My.Resources.Resources.delete_16
        Me.BildLöschenToolStripMenuItem.Name = "BildLöschenToolStripMenuItem"
        Me.BildLöschenToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.BildLöschenToolStripMenuItem.Text = "Bild &löschen"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(153, 6)
        '
        'BildExportierenToolStripMenuItem
        '
        Me.BildExportierenToolStripMenuItem.Enabled = False
        Me.BildExportierenToolStripMenuItem.Image = My.Resources.Resources.ExportPictureHS
        Me.BildExportierenToolStripMenuItem.Name = "BildExportierenToolStripMenuItem"
        Me.BildExportierenToolStripMenuItem.Size = New System.Drawing.Size(156, 22)
        Me.BildExportierenToolStripMenuItem.Text = "Bild &exportieren"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonHintergrundfarbe
        '
        Me.ToolStripButtonHintergrundfarbe.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonHintergrundfarbe.Image = My.Resources.Resources.Gradient
        Me.ToolStripButtonHintergrundfarbe.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonHintergrundfarbe.Name = "ToolStripButtonHintergrundfarbe"
        Me.ToolStripButtonHintergrundfarbe.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonHintergrundfarbe.Text = "Hintergrundfarbe"
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        Me.ToolStripSeparator5.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripDropDownButtonFenster
        '
        Me.ToolStripDropDownButtonFenster.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButtonFenster.Image = CType(resources.GetObject("ToolStripDropDownButtonFenster.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButtonFenster.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButtonFenster.Name = "ToolStripDropDownButtonFenster"
        Me.ToolStripDropDownButtonFenster.Size = New System.Drawing.Size(58, 22)
        Me.ToolStripDropDownButtonFenster.Text = "&Fenster"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.IconListControl1)
        Me.Panel1.Controls.Add(Me.RenderedToolStrip2)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(289, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(162, 268)
        Me.Panel1.TabIndex = 2
        '
        'IconListControl1
        '
        Me.IconListControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.IconListControl1.Location = New System.Drawing.Point(0, 0)
        Me.IconListControl1.Name = "IconListControl1"
        Me.IconListControl1.Size = New System.Drawing.Size(162, 243)
        Me.IconListControl1.TabIndex = 1
        Me.IconListControl1.Text = "IconListControl1"
        '
        'RenderedToolStrip2
        '
        Me.RenderedToolStrip2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.RenderedToolStrip2.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.RenderedToolStrip2.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonAddImage, Me.ToolStripButtonRemoveImage})
        Me.RenderedToolStrip2.Location = New System.Drawing.Point(0, 243)
        Me.RenderedToolStrip2.Name = "RenderedToolStrip2"
        Me.RenderedToolStrip2.Size = New System.Drawing.Size(162, 25)
        Me.RenderedToolStrip2.TabIndex = 0
        Me.RenderedToolStrip2.Text = "RenderedToolStrip2"
        '
        'ToolStripButtonAddImage
        '
        Me.ToolStripButtonAddImage.Image = My.Resources.Resources.add_16
        Me.ToolStripButtonAddImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAddImage.Name = "ToolStripButtonAddImage"
        Me.ToolStripButtonAddImage.Size = New System.Drawing.Size(49, 22)
        Me.ToolStripButtonAddImage.Text = "Neu"
        '
        'ToolStripButtonRemoveImage
        '
        Me.ToolStripButtonRemoveImage.Enabled = False
        Me.ToolStripButtonRemoveImage.Image = My.Resources.Resources.delete_16
        Me.ToolStripButtonRemoveImage.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRemoveImage.Name = "ToolStripButtonRemoveImage"
        Me.ToolStripButtonRemoveImage.Size = New System.Drawing.Size(71, 22)
        Me.ToolStripButtonRemoveImage.Text = "Löschen"
        '
        'BitmapPainter1
        '
        Me.BitmapPainter1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.BitmapPainter1.Location = New System.Drawing.Point(0, 25)
        Me.BitmapPainter1.Name = "BitmapPainter1"
        Me.BitmapPainter1.Size = New System.Drawing.Size(289, 268)
        Me.BitmapPainter1.TabIndex = 3
        Me.BitmapPainter1.Text = "BitmapPainter1"
        '
        'frm_IconCreator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(451, 315)
        Me.Controls.Add(Me.BitmapPainter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.RenderedToolStrip1)
        Me.Controls.Add(Me.RenderedStatusStrip1)
        Me.Icon = My.Resources.Resources.Icreator
        Me.MinimumSize = New System.Drawing.Size(442, 346)
        Me.Name = "frm_IconCreator"
        Me.Text = "frm_IconCreator"
        Me.RenderedStatusStrip1.ResumeLayout(False)
        Me.RenderedStatusStrip1.PerformLayout()
        Me.RenderedToolStrip1.ResumeLayout(False)
        Me.RenderedToolStrip1.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.RenderedToolStrip2.ResumeLayout(False)
        Me.RenderedToolStrip2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RenderedStatusStrip1 As Ctls.RenderedStatusStrip
    Friend WithEvents RenderedToolStrip1 As Ctls.RenderedToolStrip
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RenderedToolStrip2 As Ctls.RenderedToolStrip
    Friend WithEvents IconListControl1 As IconListControl
    Friend WithEvents BitmapPainter1 As Ctls.BitmapPainter
    Friend WithEvents ToolStripDropDownButtonDatei As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonUndo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRedo As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDropDownButtonIcon As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonHintergrundfarbe As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripDropDownButtonFenster As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents NeuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ÖffnenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButtonAddImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonRemoveImage As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SpeichernToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SpeichernunterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SchließenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BeendenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AutoIconNeuToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents NeuesBildToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BildLöschenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents BildExportierenToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel

End Class
