Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Closes every window that a test left open.
''' </summary>
Public MustInherit Class WindowTest
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        CloseAll()
    End Sub
End Class

''' <summary>
''' Drives the programs as a user would: starts windows the way My.Application does, pumps their
''' messages, and answers the modal windows (message boxes, file dialogs, frm_NewLayer) that the
''' code under test opens.
''' </summary>
Friend Module Ui
    Friend ReadOnly Property Manager As Ctls.FormsManager
        Get
            Return Global.IconCreator.My.MyProject.Application.Manager
        End Get
    End Property

    Friend ReadOnly Property Settings As Global.IconCreator.My.MySettings
        Get
            Return Global.IconCreator.My.MySettings.Default
        End Get
    End Property

    ''' <summary>
    ''' A fresh folder per call, so that no test sees another's files.
    ''' </summary>
    Friend Function NewFolder() As String
        Dim Folder As String = Path.Combine(Path.GetTempPath(), "IconCreatorTests", Guid.NewGuid.ToString("N"))
        Directory.CreateDirectory(Folder)
        Return Folder
    End Function

    ''' <summary>
    ''' A copy of a file from tests/data in a fresh folder.
    ''' </summary>
    Friend Function DataFile(ByVal Name As String) As String
        Dim Target As String = Path.Combine(NewFolder(), Name)
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", Name), Target)
        Return Target
    End Function

    Friend Function WaitFor(ByVal Condition As Func(Of Boolean), Optional ByVal Seconds As Double = 5) As Boolean
        Dim Deadline As Date = Date.Now.AddSeconds(Seconds)
        Do
            Application.DoEvents()
            If Condition() Then Return True
            Thread.Sleep(20)
        Loop While Date.Now < Deadline
        Return Condition()
    End Function

    ''' <summary>
    ''' Starts a window as My.Application does (CreateNewForm, then Show) and activates it.
    ''' </summary>
    Friend Function StartWindow(ByVal ParamArray CommandLine() As String) As IconCreator.frm_IconCreator
        Dim Frm As IconCreator.frm_IconCreator = CType(New IconCreator.IconDateiDefinition().CreateForm(), IconCreator.frm_IconCreator)
        Manager.RegisterForm(Frm, New ReadOnlyCollection(Of String)(CommandLine))
        Frm.Show()
        Activate(Frm)
        Return Frm
    End Function

    ''' <summary>
    ''' FormsManager acts on the window that its Form_Activated saw last (m_ActiveForm).
    ''' </summary>
    Friend Sub Activate(ByVal Frm As Form)
        Frm.Activate()
        Dim Active As FieldInfo = GetType(Ctls.FormsManager).GetField("m_ActiveForm", BindingFlags.Instance Or BindingFlags.NonPublic)
        Assert.True(WaitFor(Function() Active.GetValue(Manager) Is Frm), "not activated: " & Frm.Text)
    End Sub

    Friend Function FileOf(ByVal Frm As Form) As IconCreator.IconDatei
        Return CType(Manager.GetFile(Frm), IconCreator.IconDatei)
    End Function

    ''' <summary>
    ''' Closes every window; changed icons are discarded.
    ''' </summary>
    Friend Sub CloseAll()
        For Each Frm As Form In Manager.OpenForms.ToList()
            If Manager.GetFile(Frm).Veraendert Then Answer("IconCreator|No")
            Frm.Close()
        Next
    End Sub

    ''' <summary>
    ''' Answers the next modal windows in order, from a timer of the calling thread. A step is
    ''' "Title|Button" and may name more settings: a path goes into a file dialog's name box, any
    ''' other text clicks the check box or radio button of that text. Steps left after 10 seconds
    ''' are dropped.
    ''' </summary>
    Friend Sub Answer(ByVal ParamArray Steps() As String)
        Dim Queue As New Queue(Of String())(Steps.Select(Function(S) S.Split("|"c)))
        Dim Deadline As Date = Date.Now.AddSeconds(10)
        Dim Timer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler Timer.Tick,
            Sub()
                If Queue.Count = 0 OrElse Date.Now > Deadline Then
                    Timer.Dispose()
                    Exit Sub
                End If
                Dim S() As String = Queue.Peek
                Dim Frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(F) F.Modal AndAlso F.Text = S(0))
                If Frm Is Nothing Then Exit Sub
                Queue.Dequeue()
                ' Clicked outside this tick, so that a window the click opens is answered too.
                Frm.BeginInvoke(New Action(Sub() Perform(Frm, S)))
            End Sub
        Timer.Start()
    End Sub

    Private Sub Perform(ByVal Frm As Form, ByVal S() As String)
        For Each Setting As String In S.Skip(2)
            If Setting.StartsWith("/") Then
                Frm.Controls.OfType(Of ComboBox).First(Function(C) C.DropDownStyle = ComboBoxStyle.DropDown).Text = Setting
            Else
                Dim Box As ButtonBase = AllControls(Frm).OfType(Of ButtonBase).First(Function(C) C.Text = Setting)
                If TypeOf Box Is RadioButton Then CType(Box, RadioButton).Checked = True Else CType(Box, CheckBox).Checked = Not CType(Box, CheckBox).Checked
            End If
        Next
        AllControls(Frm).OfType(Of Button).First(Function(B) B.Text = S(1)).PerformClick()
    End Sub

    Private Function AllControls(ByVal Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(C) {C}.Concat(AllControls(C)))
    End Function

    ''' <summary>
    ''' Calls a control's protected On... method, as the window system would.
    ''' </summary>
    Friend Sub Raise(ByVal Target As Control, ByVal Method As String, ByVal Args As EventArgs)
        Target.GetType().GetMethod(Method, BindingFlags.Instance Or BindingFlags.NonPublic, Nothing, {Args.GetType()}, Nothing).Invoke(Target, {Args})
    End Sub

    Friend Function Mouse(ByVal X As Integer, ByVal Y As Integer, Optional ByVal Button As MouseButtons = MouseButtons.None, Optional ByVal Delta As Integer = 0) As MouseEventArgs
        Return New MouseEventArgs(Button, 1, X, Y, Delta)
    End Function

    ''' <summary>
    ''' A mouse click as the window system delivers it: move without a button, press, release.
    ''' </summary>
    Friend Sub Click(ByVal Target As Control, ByVal X As Integer, ByVal Y As Integer)
        Raise(Target, "OnMouseMove", Mouse(X, Y))
        Raise(Target, "OnMouseDown", Mouse(X, Y, MouseButtons.Left))
        Raise(Target, "OnMouseUp", Mouse(X, Y, MouseButtons.Left))
    End Sub

    Friend Function Snapshot(ByVal Target As Control) As Bitmap
        Dim B As New Bitmap(Target.Width, Target.Height)
        Target.DrawToBitmap(B, New Rectangle(0, 0, Target.Width, Target.Height))
        Return B
    End Function
End Module
