Public Class FileTypeRegistrar

    Shared Sub Main()
        ' Programm möglicherweise mit Argumenten zum Registrieren aufgerufen?
        Dim Zeile As String = Environment.CommandLine
        Dim PosStern As Integer = Zeile.IndexOf("/*/")
        If PosStern = -1 Then
            MessageBox.Show("Start ohne Argumente")
            Exit Sub
        End If
        Zeile = Zeile.Replace("/*/", "*")

        Dim Args() As String = Zeile.Split("*")
        ' Eight parts: the program path before the first separator, plus the seven settings.
        If Not Args.Length = 8 Then
            MessageBox.Show("Anzahl der Argumente stimmt nicht")
            Exit Sub
        End If
        ' Der erste Eintrag des Array ist wurscht, 
        'da der Programmname in element 0 steht
        For i As Integer = 1 To Args.Length - 1
            ' Removes spaces around the separators, so " C:\App " becomes "C:\App".
            Args(i) = Args(i).Trim()
        Next
        ' Registrieren
        Registrieren(Args(1), Args(2), Args(3), Args(4), Args(5), Args(6), Args(7))
    End Sub


    ''' <summary>
    ''' Stellt die Verknüpfungen für einen Dateityp her, 
    ''' so daß der angegebene Dateityp 
    ''' von Windows dem Programm zugeordnet wird.
    ''' </summary>
    ''' <param name="AppDirectory">Ausführungspfad der Anwendung, die diese Funktion aufruft 
    ''' (z.B. CurrentDirectory der aufrufenden Anwendung)</param>
    ''' <param name="AppShortTitle">Anwendungsname (per Konvention ohne Leer- 
    ''' oder Sonderzeichen z.B. "MyDateityp")</param>
    ''' <param name="AppTitle">Titelzeilen-Text des Programms </param>
    ''' <param name="DocumentName">Name der Daten (z.B. Buchhaltungsdatei)</param>
    ''' <param name="ExeFileName">Name der Programm-Exe-Datei (z.B. "csMyOpener.exe")</param>
    ''' <param name="IconFileName">Vollständiger Name der zu verwendenden Icon-Datei </param>
    ''' <param name="Extension">Zu verknüpfende Endung, z.B. "*.xdf"</param>
    Private Shared Sub Registrieren(ByVal AppDirectory As String, _
                                    ByVal AppShortTitle As String, _
                                    ByVal AppTitle As String, _
                                    ByVal DocumentName As String, _
                                    ByVal ExeFileName As String, _
                                    ByVal IconFileName As String, _
                                    ByVal Extension As String)
        Try
            Dim ClassesRoot As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.ClassesRoot
            Dim Schluessel As Microsoft.Win32.RegistryKey = ClassesRoot.CreateSubKey(AppShortTitle)
            Schluessel.SetValue("", AppTitle & " " & DocumentName)

            Dim OpenKey As Microsoft.Win32.RegistryKey = Schluessel.CreateSubKey("shell\open\command")
            ' Windows puts the opened file's path in place of %1; "/open/" follows it as a further
            ' argument. Both paths are quoted, so a space in them does not split them.
            OpenKey.SetValue("", """" & AppDirectory & "\" & ExeFileName & """ ""%1"" /open/")
            OpenKey.Close()

            If Not IconFileName = "" Then
                ' Text vor Komma steht für Icon; Text nach Komma für Iconindex!
                ' Iconindex = 0 bedeutet:     erstes Icon in der Datei verwenden
                OpenKey = Schluessel.CreateSubKey("DefaultIcon")
                OpenKey.SetValue("", AppDirectory & "\" & IconFileName & ",0")
                OpenKey.Close()
            End If

            Schluessel.Close()
            ' The extension key's default value names the key created above, which links the two.
            ' Extension becomes the key name as given; ".xdf" shows as "*.xdf" in the message.
            Schluessel = ClassesRoot.CreateSubKey(Extension)
            Schluessel.SetValue("", AppShortTitle)
            Schluessel.Close()
            MessageBox.Show("Die Verknüpfung zum aktuellen Dateityp (" & AppTitle & " " & DocumentName & " - *" & Extension & ") im ClassesRoot der Registry war erfolgreich.")
        Catch ex As Exception
            ' Keys written before a failure stay in place.
            MessageBox.Show(ex.Message)
        End Try
    End Sub

End Class
