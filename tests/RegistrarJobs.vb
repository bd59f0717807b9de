Imports System.IO
Imports Microsoft.Win32

''' <summary>
''' The file-type registration: DateiTypRegistrierer on its own and started by IconCreator. Both
''' write Mono's file-backed ClassesRoot; the registrar then waits in its message box, so each test
''' ends it once the keys are read.
''' </summary>
Public Class RegistrarJobs
    Private Shared ReadOnly Folder As String = AppDomain.CurrentDomain.BaseDirectory

    Private Shared Function DefaultValue(ByVal Key As String) As Object
        Using K As RegistryKey = Registry.ClassesRoot.OpenSubKey(Key)
            Return If(K Is Nothing, Nothing, K.GetValue(""))
        End Using
    End Function

    ''' <summary>
    ''' Mono writes each key's values to its file a moment after SetValue, key by key in no fixed order.
    ''' </summary>
    Private Shared Function Written(ByVal ParamArray Keys() As String) As Boolean
        Return WaitFor(Function() Keys.All(Function(K) DefaultValue(K) IsNot Nothing), 20)
    End Function

    Private Shared Sub DeleteKeys(ByVal ParamArray Keys() As String)
        For Each Key As String In Keys
            Registry.ClassesRoot.DeleteSubKeyTree(Key, False)
        Next
    End Sub

    ''' <summary>
    ''' Ends the registrars that the test started, the children of this process: their parent id is
    ''' the second field after the name in /proc/&lt;id&gt;/stat.
    ''' </summary>
    Private Shared Sub EndRegistrars()
        Dim Own As String = Process.GetCurrentProcess().Id.ToString()
        For Each P As Process In Process.GetProcesses()
            Try
                Dim Stat As String = File.ReadAllText("/proc/" & P.Id & "/stat")
                If Stat.Substring(Stat.LastIndexOf(")") + 2).Split(" "c)(1) = Own Then P.Kill()
            Catch ex As Exception
            End Try
        Next
    End Sub

    Private Shared Sub StartRegistrar(ByVal Arguments As String)
        Process.Start(New ProcessStartInfo(Path.Combine(Folder, "DateiTypRegistrierer.exe"), Arguments) With {.UseShellExecute = False})
    End Sub

    <Fact> Public Sub RegisterFileTypeHandsTheRegistrarTheProgramsSettings()
        DeleteKeys("IconCreator", ".ico")
        Try
            Manager.RegisterFileType(Folder)
            Assert.True(Written(".ico", "IconCreator", "IconCreator\shell\open\command"))
            Assert.Equal("IconCreator Icon", DefaultValue("IconCreator"))
            Assert.Equal("""" & Application.StartupPath & "\" & Path.GetFileName(Application.ExecutablePath) & """ ""%1"" /open/", DefaultValue("IconCreator\shell\open\command"))
            Assert.Equal("IconCreator", DefaultValue(".ico"))
        Finally
            EndRegistrars()
        End Try
    End Sub

    <Fact> Public Sub TheRegistrarWritesItsSevenSettingsAndNothingForAWrongCount()
        Dim Name As String = "IcTest" & Guid.NewGuid.ToString("N")
        ' A program folder with a space stays one argument.
        Dim Dir As String = Path.Combine(Folder, "Mein Ordner")
        Try
            StartRegistrar("/*/" & Dir & " /*/" & Name & " /*/Titel /*/Dokument /*/prog.exe /*/ /*/." & Name)
            Assert.True(Written("." & Name, Name, Name & "\shell\open\command"))
            Assert.Equal("Titel Dokument", DefaultValue(Name))
            Assert.Equal("""" & Dir & "\prog.exe"" ""%1"" /open/", DefaultValue(Name & "\shell\open\command"))
            Assert.Null(DefaultValue(Name & "\DefaultIcon"))
            Assert.Equal(Name, DefaultValue("." & Name))
            StartRegistrar("/*/" & Folder & " /*/" & Name & "x /*/Titel")
            StartRegistrar("")
            Assert.False(WaitFor(Function() DefaultValue(Name & "x") IsNot Nothing, 5))
        Finally
            EndRegistrars()
            DeleteKeys(Name, "." & Name)
        End Try
    End Sub
End Class
