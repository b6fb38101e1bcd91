Imports System.Collections.ObjectModel
Imports System.IO
Imports System.Reflection
Imports FSInsert2MitariaCOM

''' <summary>
''' The plug-in as the host calls it, and the program reading back what it packs.
''' </summary>
Public Class PluginTests

    ''' <summary>
    ''' Host data with warehouse 1, the sample database and SQL login, and operator id 2; a test
    ''' overrides one property with With to provoke one failure.
    ''' </summary>
    Private Class DaneHosta
        Implements ZestManLib.IZestawienieComDane
        Public Property MagazynId As Integer = 1 Implements ZestManLib.IZestawienieComDane.MagazynId
        Public Property SerwerSQL As String = Serwer Implements ZestManLib.IZestawienieComDane.SerwerSQL
        Public Property BazaSQL As String = Baza Implements ZestManLib.IZestawienieComDane.BazaSQL
        Public Property LoginSQL As String = "sa" Implements ZestManLib.IZestawienieComDane.LoginSQL
        Public Property HasloSQL As String = "Haslo_123" Implements ZestManLib.IZestawienieComDane.HasloSQL
        Public Property AutentykacjaWindows As Boolean = False Implements ZestManLib.IZestawienieComDane.AutentykacjaWindows
        Public Property UzytkownikId As Integer = 2 Implements ZestManLib.IZestawienieComDane.UzytkownikId
        Public Property UzytkownikNazwiskoImie As String = "Żak Łucja" Implements ZestManLib.IZestawienieComDane.UzytkownikNazwiskoImie
        Public Property UzytkownikHaslo As String = "hasło" Implements ZestManLib.IZestawienieComDane.UzytkownikHaslo
    End Class

    ''' <summary>The argument of the program that Wykonaj started; the program is then ended.</summary>
    Private Shared Function ArgumentProgramu() As String
        ' Polls up to 100 times, 100 ms apart, because Wykonaj starts the program and returns
        ' without waiting for it.
        For proba As Integer = 1 To 100
            ' Each numeric folder under /proc is a process, and its cmdline file holds the
            ' arguments separated by NUL characters.
            For Each katalog As String In Directory.GetDirectories("/proc")
                Dim pid As Integer
                If Not Integer.TryParse(Path.GetFileName(katalog), pid) Then Continue For
                Dim argumenty As String() = {}
                ' A process can end between listing and reading, so a failed read just gives no
                ' arguments.
                Try
                    argumenty = File.ReadAllText(katalog + "/cmdline").Split(ChrW(0))
                Catch ex As Exception
                End Try
                Dim arg As String = argumenty.FirstOrDefault(Function(a) a.EndsWith("TzG3"))
                ' The matching process must also be running FSInsert2Mitaria.exe, so another
                ' process that happens to carry such an argument is left alone.
                If arg IsNot Nothing AndAlso argumenty.Any(Function(a) a.EndsWith("FSInsert2Mitaria.exe")) Then
                    Using program As Process = Process.GetProcessById(pid)
                        ' Killed at once so the program never opens its window; only its argument
                        ' is needed.
                        program.Kill()
                        program.WaitForExit()
                    End Using
                    Return arg
                End If
            Next
            Threading.Thread.Sleep(100)
        Next
        Throw New TimeoutException("the program was not started")
    End Function

    <Fact>
    Public Sub Wykonaj_StartsTheProgram_WhichReadsTheHostsDatabaseAndOperatorFromItsArgument()
        Assert.Empty(Komunikaty(Sub() Call New FSInsert2MitariaCOMClass().Wykonaj(New DaneHosta)))
        Dim arg As String = ArgumentProgramu()

        ' InternalCommandLine is non-public; setting it gives the in-process application the
        ' captured argument as its command line without starting the program.
        Dim linia As PropertyInfo = GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance)
        linia.SetValue(FSInsert2Mitaria.My.MyProject.Application, New ReadOnlyCollection(Of String)({arg}))
        Try
            Dim fbaza As New fm_konfiguracja_bazy
            ' In Serwis mode and without a saved database, Init must take everything from the
            ' argument: the server, database, login, password and operator that DaneHosta
            ' supplied.
            Assert.True(fbaza.Init(Nothing, fm_konfiguracja_bazy.RodzajUzyciaEnum.Serwis, Form1.reg_proj, Form1.Reg_Proj_XML, fm_konfiguracja_bazy.RodzajBazLoginEnum.WymagajLoginu, "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.NieZapisujWybranejBazy))
            Assert.True(fbaza.com_dll)
            Assert.True(fbaza.fmResult)
            Assert.Equal(2, fbaza.com_GTUserID)
            Assert.Equal("Żak Łucja", fbaza.com_GTUserNazwiskoImie)
            Assert.Equal("hasło", fbaza.com_GTUserPasswd)
            Assert.Equal(Serwer, fbaza.SQLServerNazwa)
            Assert.Equal(Baza, fbaza.SQLWybranaBaza)
            Assert.Equal("sa", fbaza.SQLServerLogin)
            Assert.Equal("Haslo_123", fbaza.SQLServerHaslo)
            Assert.False(fbaza.SQLServerWinAuth)
            ' The entity name is not in DaneHosta, so it can only have come from the database the
            ' argument points to.
            Assert.Equal("Hurtownia Żółw", fbaza.SQLWybranyPodmiot)
        Finally
            ' Clears the injected command line so later tests do not see it.
            linia.SetValue(FSInsert2Mitaria.My.MyProject.Application, Nothing)
        End Try
    End Sub

    <Fact>
    Public Sub Wykonaj_Refuses_AWrongConnection_AMissingProgram_AndARunningOne()
        Dim wtyczka As New FSInsert2MitariaCOMClass
        ' With a wrong SQL password, exactly one message box about the database connection is
        ' expected.
        Assert.Equal(New String() {"Bład uruchomienia połączenia z bazą Insert GT"}, Komunikaty(Sub() wtyczka.Wykonaj(New DaneHosta With {.HasloSQL = "zle"})))

        Dim exe As String = Path.Combine(Path.GetDirectoryName(GetType(FSInsert2MitariaCOMClass).Assembly.Location), "FSInsert2Mitaria.exe")
        ' The executable beside the plug-in assembly is renamed here and renamed back in Finally,
        ' so later tests can start it.
        File.Move(exe, exe + ".bak")
        Try
            Assert.Equal(New String() {"Brak pliku z programem głównym"}, Komunikaty(Sub() wtyczka.Wykonaj(New DaneHosta)))
        Finally
            File.Move(exe + ".bak", exe)
        End Try

        ' a process of that name, whatever it is
        Dim inny As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString, "FSInsert2Mitaria")
        ' A fresh GUID folder lets the copy be named exactly FSInsert2Mitaria without clashing
        ' with other files.
        Directory.CreateDirectory(Path.GetDirectoryName(inny))
        File.Copy("/bin/sleep", inny)
        Using p As Process = Process.Start(New ProcessStartInfo(inny, "30") With {.UseShellExecute = False})
            Try
                Assert.Equal(New String() {"Jest już uruchomiony program na tym stanowisku"}, Komunikaty(Sub() wtyczka.Wykonaj(New DaneHosta)))
            Finally
                ' Killed in Finally so the 30-second process does not outlive a failed assertion.
                p.Kill()
                p.WaitForExit()
            End Try
        End Using
    End Sub
End Class
