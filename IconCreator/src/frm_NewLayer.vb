''' <summary>
''' A dialog for choosing the size, color depth and PNG flag of a new icon image, preselected from a
''' given format. It also asks whether the new image should be based on the currently selected one.
''' The constructor fills the controls while m_Init is set, then builds ResultFormat once; after
''' that, every control change rebuilds it through RefreshResult. On OK the chosen format is checked
''' against every image in the list, and a match asks whether to overwrite before closing. The
''' "based on current image" choice is kept in My.Settings and is offered only when the list has a
''' selected item.
''' </summary>
Public Class frm_NewLayer

    Private m_ImageFormat As IconImageFormat
    ''' <summary>
    ''' True only while the constructor sets controls, so the CheckedChanged handlers do nothing
    ''' until RefreshResult runs once at the end.
    ''' </summary>
    Private m_Init As Boolean = False
    Private m_Images As IconImageList
    ''' <summary>
    ''' The constructor always overwrites this default, from the setting or with False.
    ''' </summary>
    Private m_AktuellesBildAlsGrundlage As Boolean = True

    ''' <summary>
    ''' Stays Nothing until the constructor's final RefreshResult call, and afterwards follows every
    ''' control change.
    ''' </summary>
    Private m_ResultFormat As IconImageFormat

    ReadOnly Property ResultFormat() As IconImageFormat
        Get
            Return Me.m_ResultFormat
        End Get
    End Property

    ReadOnly Property AktuellesBildAlsGrundlage() As Boolean
        Get
            Return Me.m_AktuellesBildAlsGrundlage
        End Get
    End Property

    Sub New(ByVal PreferredFormat As IconImageFormat, ByVal images As IconImageList, ByVal BackColor As Color)

        InitializeComponent()

        Me.m_ImageFormat = PreferredFormat
        Me.m_Images = images

        Me.m_Init = True

        Me.CheckBoxPNG.Checked = Me.m_ImageFormat.IsPNG
        ' A width outside the five listed values checks no size button here.
        Select Case Me.m_ImageFormat.Width
            Case 256
                Me.RadioButtonSize256.Checked = True
            Case 48
                Me.RadioButtonSize48.Checked = True
            Case 32
                Me.RadioButtonSize32.Checked = True
            Case 24
                Me.RadioButtonSize24.Checked = True
            Case 16
                Me.RadioButtonSize16.Checked = True
        End Select
        Select Case Me.m_ImageFormat.BitsPerPixel
            Case 32
                Me.RadioButtonFarben32Bit.Checked = True
            Case 8
                Me.RadioButtonFarben8Bit.Checked = True
            Case 4
                Me.RadioButtonFarben4Bit.Checked = True
        End Select

        ' With no selected image there is nothing to base the new one on, so the option is forced
        ' off and hidden, and the stored setting is left untouched.
        If Me.m_Images.SelectedItem IsNot Nothing Then
            Me.m_AktuellesBildAlsGrundlage = My.Settings.AktuellesBildAlsGrundlage
            Me.CheckBoxAktuellesBild.Visible = True
            Me.CheckBoxAktuellesBild.Checked = Me.m_AktuellesBildAlsGrundlage
        Else
            Me.m_AktuellesBildAlsGrundlage = False
            Me.CheckBoxAktuellesBild.Checked = False
            Me.CheckBoxAktuellesBild.Visible = False
        End If

        Me.m_Init = False
        Me.RefreshResult()
        Me.BackColor = BackColor

    End Sub

    Private Sub RadioButtonSize_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonSize256.CheckedChanged, RadioButtonSize48.CheckedChanged, RadioButtonSize32.CheckedChanged, RadioButtonSize24.CheckedChanged, RadioButtonSize16.CheckedChanged

        If Me.m_Init Then Exit Sub

        Me.RefreshResult()
    End Sub

    Private Sub RadioButtonFarben_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RadioButtonFarben32Bit.CheckedChanged, RadioButtonFarben8Bit.CheckedChanged, RadioButtonFarben4Bit.CheckedChanged

        If Me.m_Init Then Exit Sub

        Me.RefreshResult()
    End Sub


    Private Sub CheckBoxAktuellesBild_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxAktuellesBild.CheckedChanged

        If Me.m_Init Then Exit Sub

        ' Persisting the choice here makes the next dialog open with the same answer.
        My.Settings.AktuellesBildAlsGrundlage = Me.CheckBoxAktuellesBild.Checked
        Me.m_AktuellesBildAlsGrundlage = Me.CheckBoxAktuellesBild.Checked

    End Sub

    Private Sub RefreshResult()

        ' Both default to 0, so a group with no checked button puts 0 into the format.
        Dim Groesse, Farben As Integer

        If Me.RadioButtonSize256.Checked Then
            Groesse = 256
        ElseIf Me.RadioButtonSize48.Checked Then
            Groesse = 48
        ElseIf Me.RadioButtonSize32.Checked Then
            Groesse = 32
        ElseIf Me.RadioButtonSize24.Checked Then
            Groesse = 24
        ElseIf Me.RadioButtonSize16.Checked Then
            Groesse = 16
        End If

        If Me.RadioButtonFarben32Bit.Checked Then
            Farben = 32
        ElseIf Me.RadioButtonFarben8Bit.Checked Then
            Farben = 8
        ElseIf Me.RadioButtonFarben4Bit.Checked Then
            Farben = 4
        End If

        ' Width and height always get the same value, e.g. the 48 button with 8 Bit gives a 48x48
        ' 8-bit format.
        Me.m_ResultFormat = New IconImageFormat(Groesse, Groesse, Farben, Me.CheckBoxPNG.Checked)

    End Sub

    Private Sub CheckBoxPNG_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBoxPNG.CheckedChanged
        If Me.m_Init Then Exit Sub

        Me.RefreshResult()
    End Sub

    Private Sub ButtonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonOK.Click

        Dim Exists As Boolean = False
        ' A linear scan that stops at the first image whose CompareTo with the chosen format
        ' returns 0.
        For Each img As IconImage In Me.m_Images
            If img.CompareTo(Me.m_ResultFormat) = 0 Then
                Exists = True
                Exit For
            End If
        Next

        If Exists Then
            Dim Antwort As DialogResult = MessageBox.Show("Es existiert bereits ein Bild mit dem ausgewählten Format." & vbCrLf & "Soll es überschrieben werden?", My.Application.Manager.AnwendungsTitel, MessageBoxButtons.YesNoCancel, MessageBoxIcon.Question)

            ' Yes closes with OK so the caller goes ahead, No closes with Cancel, and Cancel
            ' leaves the dialog open so the user can pick another format.
            Select Case Antwort
                Case Windows.Forms.DialogResult.Yes
                    Me.DialogResult = Windows.Forms.DialogResult.OK
                    Me.Close()
                Case Windows.Forms.DialogResult.Cancel
                Case Windows.Forms.DialogResult.No
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    Me.Close()
            End Select
        Else
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        End If

    End Sub

End Class
