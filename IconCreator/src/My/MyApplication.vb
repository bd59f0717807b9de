' Creates one form per launch from a single IconDateiDefinition and registers each form with a
' shared forms manager along with its command line. Later launches passed to this instance open
' another form here.
Imports System.Collections.ObjectModel

Namespace My
  Partial Friend Class MyApplication
    Private m_Definition As New IconDateiDefinition
    Private m_Manager As Ctls.FormsManager

    Public ReadOnly Property Manager() As Ctls.FormsManager
      Get
        If m_Manager Is Nothing Then
          ' Set on first access so the application runs until every form is closed, not just the
          ' main form.
          Me.ShutdownStyle = Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterAllFormsClose
          m_Manager = New Ctls.FormsManager(m_Definition)
        End If
        Return m_Manager
      End Get
    End Property

    Protected Overrides Sub OnStartupNextInstance(ByVal eventArgs As Microsoft.VisualBasic.ApplicationServices.StartupNextInstanceEventArgs)
      MyBase.OnStartupNextInstance(eventArgs)

      Dim Frm As Form = CreateNewForm(eventArgs.CommandLine)
      Frm.Show()
    End Sub

    Protected Overrides Sub OnRun()
      ' CreateNewForm reads Manager, so the shutdown mode is set before the base run shows this
      ' form.
      My.Application.MainForm = CreateNewForm(Me.CommandLineArgs)
      MyBase.OnRun()
    End Sub

    Private Function CreateNewForm(ByVal CommandLine As ReadOnlyCollection(Of String)) As Form
      Dim Frm As Form = m_Definition.CreateForm
      Manager.RegisterForm(Frm, CommandLine)
      Return Frm
    End Function
  End Class

End Namespace
