Imports System.IO
Imports System.Text

''' <summary>
''' Plik > Konfiguracja and Generuj, through Form1's default instance and fm_konfiguracja as the
''' program joins them, on the sample database.
''' </summary>
Public Class EksportTests
    ''' <summary>
    ''' Registry key under the current user where the program reads WolnySerwer; the last test sets
    ''' that value and deletes it again.
    ''' </summary>
    Private Const Klucz As String = "HKEY_CURRENT_USER\Software\GET IT\FSInsert2Mitaria"

    ' FS 1/MAG: net prices, line 1 drawn from two batches; FS 2/MAG: gross prices with 10% discount
    Private Shared ReadOnly PozycjeFS1 As String() = {
        " 100023456789 Apap 500 mg, 12 tabletek                      5.00            5.00            20.00      8    5.00              27.05.31    AP2311A         21.20.13.0     5.40            5.40            0.00   5909990733828   ",
        " 100023456789 Apap 500 mg, 12 tabletek                      5.00            5.00            10.00      8    5.00              27.11.30    AP2402B         21.20.13.0     5.40            5.40            0.00   5909990733828   ",
        " 100098765432 Witamina C 1000 mg, 30 kapsułek               12.50           11.25           5.00       23   12.50             28.03.31    WC0001          21.20.11.0     15.38           13.84           10.00  5906204017133   "}
    ''' <summary>
    ''' Expected item line of FS 2/MAG, whose fixed-width columns must line up with the item header
    ''' checked in the layout test.
    ''' </summary>
    Private Shared ReadOnly PozycjaFS2 As String =
        " 100055500011 Maść żywokostowa 50 g                         100.00          90.00           2.00       23   100.00            27.08.31    ZYW-77          20.42.15.0     123.00          110.70          10.00  5907529485129   "

    Private Shared Function Przygotuj() As Form1
        Dim f As Form1 = FSInsert2Mitaria.My.MyProject.Forms.Form1
        f.Myconn = Polacz()
        Assert.True(f.init_form())
        f.KhPoleWybr = "kh_Pole1"
        f.TwPoleWybr = "tw_Pole1"
        Form1.demo = False
        ' A new folder named by a GUID for each test, so a file left by another test can never
        ' satisfy File.Exists.
        f.tx_folder.Text = Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString)).FullName
        Return f
    End Function

    Private Shared Sub Zaznacz(ByVal f As Form1, ByVal ParamArray numery As String())
        For Each r As DataRow In f.dokumenty.Rows
            ' Unlisted rows are set to False because the form's default instance is shared between
            ' tests and may still hold ticks from an earlier one.
            r("zaznacz") = numery.Contains(r("dok_nrPelny").ToString)
        Next
    End Sub

    ''' <summary>Generuj; returns the texts of the message boxes that it shows.</summary>
    Private Shared Function Generuj(ByVal f As Form1, Optional ByVal odpowiedz As DialogResult = DialogResult.OK) As List(Of String)
        Return Komunikaty(Sub() Kliknij(f.bt_generuj), odpowiedz)
    End Function

    Private Shared Function Plik(ByVal f As Form1, ByVal numer As String) As String
        ' Example: FS 1/MAG becomes Faktura_FS 1_MAG.KT1 in the output folder, since a slash
        ' cannot appear in a file name.
        Return Path.Combine(f.tx_folder.Text, "Faktura_" + numer.Replace("/", "_") + ".KT1")
    End Function

    Private Shared Function CzytajPlik(ByVal f As Form1, ByVal numer As String) As String()
        ' Code page 1250 is used so that Polish letters in names and addresses compare equal to
        ' the expected strings.
        Return File.ReadAllLines(Plik(f, numer), Encoding.GetEncoding(1250))
    End Function

    Private Shared Function Dzien(ByVal dni As Integer) As String
        ' Invoice dates are compared relative to today; Dzien(-10) gives the yy.MM.dd text for the
        ' day ten days ago, the format the header row uses.
        Return Date.Today.AddDays(dni).ToString("yy.MM.dd")
    End Function

    <Fact>
    Public Sub Konfiguracja_IsSavedOnlyWhenComplete_AndReadOnTheNextStart()
        ' Unlike Przygotuj, this drops the stored configuration first, so init_form starts with
        ' none.
        Dim f As Form1 = FSInsert2Mitaria.My.MyProject.Forms.Form1
        f.Myconn = Polacz()
        UsunKonfiguracje(f.Myconn.SqlConn)
        Assert.True(f.init_form())
        Dim fk As New fm_konfiguracja
        fk.Show()
        Application.DoEvents()
        Assert.Equal("Pole Własne 1: Identyfikator dostawcy", fk.cmb_polekh.Items(0))
        Assert.Equal(8, fk.cmb_polekh.Items.Count)
        Assert.Equal(New Object() {"Brak obsługi kodu BLOZ-12", "Pole Własne 1: Kod BLOZ-12", "Pole Własne 2: Grupa", "Pole Własne 3"}, fk.cmb_twpole_wlasne.Items.Cast(Of Object).Take(4).ToArray)

        ' Index 1 of the contractor list is its second custom field, and index 2 of the product
        ' list is Pole Własne 2 (index 0 there is the no-code entry), so both are expected to map
        ' to kh_Pole2 and tw_Pole2.
        fk.cmb_polekh.SelectedIndex = 1
        fk.cmb_twpole_wlasne.SelectedIndex = 2
        ' A folder of only a space must be refused: the dialog stays open and nothing is stored,
        ' so the configuration still holds default data.
        fk.tx_katalog.Text = " "
        fk.bt_zapisz.PerformClick()
        Assert.True(fk.Visible)
        Assert.True(f.konf.DefaultData)

        fk.tx_katalog.Text = "/tmp/eksport KT1"
        fk.bt_zapisz.PerformClick()
        Assert.False(fk.Visible)
        Assert.Equal("kh_Pole2", f.KhPoleWybr)
        Assert.Equal("tw_Pole2", f.TwPoleWybr)

        ' The fields are cleared before init_form, so passing values can only come from the stored
        ' configuration.
        f.KhPoleWybr = ""
        f.TwPoleWybr = ""
        Assert.True(f.init_form())
        Assert.Equal("kh_Pole2", f.KhPoleWybr)
        Assert.Equal("tw_Pole2", f.TwPoleWybr)
        Assert.Equal("/tmp/eksport KT1", f.tx_folder.Text)
        fk = New fm_konfiguracja
        fk.Show()
        Application.DoEvents()
        ' A new dialog must preselect the stored choices, indexes 1 and 2 as set above.
        Assert.Equal(1, fk.cmb_polekh.SelectedIndex)
        Assert.Equal(2, fk.cmb_twpole_wlasne.SelectedIndex)
        Assert.Equal("/tmp/eksport KT1", fk.tx_katalog.Text)
        fk.Close()
    End Sub

    <Fact>
    Public Sub Generuj_WritesEachTickedInvoice_LaidOutLineByLine()
        Dim f As Form1 = Przygotuj()
        Zaznacz(f, "FS 1/MAG", "FS 2/MAG")
        Assert.Empty(Generuj(f))

        ' Each dash-padded label marks where a column starts; every item line must match these
        ' widths exactly.
        Dim naglowekPozycji As String = "-KSBLOZ-------NazwaTowaru-----------------------------------CenaTransBU-----CenaTrans-------Ilosc------VAT--CenaDetal-------DataWaznosci--Seria-----------SymbolSWW------BCenaTransBU----BCenaTrans------RCeny--KodKreskowy-----"
        Dim stopka As String = ". GET IT 2013        Koniec specyfikacji: --------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------"
        Dim linie As String() = CzytajPlik(f, "FS 1/MAG")
        ' The first nine lines are the seller block, the document header labels, one header row
        ' (issue date, sale date, supplier identifier, due date, a 1 and the document symbol),
        ' then the item header.
        Assert.Equal(New String() {
            ". Sprzedawca:",
            ". Hurtownia Leków Żółw Spółka z o.o.",
            ". ul. Piłsudskiego 12",
            ". 90-001 Łódź",
            ". NIP: 111-11-11-111 tel. 42 123 45 67",
            ".",
            "-DataWystawienia-DataSprzedazy-IdentDostawcy------------IdentOdbiorcy-TerminPlatnosci-StandardPL-SymbolDokumentu-----------",
            "     " + Dzien(-10) + "       " + Dzien(-10) + "   DOST-0017                                  " + Dzien(4) + "         1     FS 1/MAG                  ",
            naglowekPozycji}, linie.Take(9).ToArray)
        ' the two batches of line 1 may come in either order
        Assert.Equal(PozycjeFS1.OrderBy(Function(l) l), linie.Skip(9).Take(3).OrderBy(Function(l) l))
        ' The footer follows the three item lines, and a length of 13 allows no extra line after
        ' it.
        Assert.Equal(stopka, linie(12))
        Assert.Equal(13, linie.Length)

        linie = CzytajPlik(f, "FS 2/MAG")
        Assert.Equal("     " + Dzien(-3) + "       " + Dzien(-3) + "   DOST-0042                                  " + Dzien(11) + "         1     FS 2/MAG                  ", linie(7))
        Assert.Equal(New String() {naglowekPozycji, PozycjaFS2, stopka}, linie.Skip(8).ToArray)
        ' FS 3/MAG was not ticked, so no file may exist for it.
        Assert.False(File.Exists(Plik(f, "FS 3/MAG")))
    End Sub

    <Fact>
    Public Sub Generuj_LeavesBlanksForMissingDates()
        Dim f As Form1 = Przygotuj()
        Zaznacz(f, "FS 3/MAG")
        Assert.Empty(Generuj(f))
        Dim linie As String() = CzytajPlik(f, "FS 3/MAG")
        ' With no sale date and no due date, both columns are filled with spaces of the same width
        ' instead of being dropped, so the columns after them stay aligned.
        Assert.Equal("     " + Dzien(0) + "                  DOST-0108                                          " + "         1     FS 3/MAG                  ", linie(7))
        ' the service line has no delivery batch
        Assert.Equal("              Usługa transportowa                           10.00           10.00           1.00       23   10.00                                         49.41.19.0     12.30           12.30           0.00                   ", linie(10))
    End Sub

    <Fact>
    Public Sub Generuj_InTheDemoEdition_RefusesInvoicesAfterTheDemoDate_AndWritesTheOthers()
        Dim f As Form1 = Przygotuj()
        ' This range holds both 2013 invoices; the demo limit must let FS 7/2013 through and
        ' refuse FS 9/2013.
        f.dt1.Value = New Date(2013, 10, 1)
        f.dt2.Value = New Date(2013, 11, 30)
        Zaznacz(f, "FS 7/2013", "FS 9/2013")
        ' Set after Przygotuj, which clears it, and reset in Finally because the flag is shared
        ' and other tests expect the full edition.
        Form1.demo = True
        Try
            Dim teksty As List(Of String) = Generuj(f)
            Assert.StartsWith("Dokument FS 9/2013 nie może zostać wyeksportowany. Ograniczenia wersji demonstracyjnej", Assert.Single(teksty))
        Finally
            Form1.demo = False
        End Try
        ' The refused invoice does not stop the batch; the other one is still written.
        Assert.True(File.Exists(Plik(f, "FS 7/2013")))
        Assert.False(File.Exists(Plik(f, "FS 9/2013")))
    End Sub

    <Fact>
    Public Sub Generuj_WhenTheFileExists_NoKeepsItAndStopsTheBatch()
        Dim f As Form1 = Przygotuj()
        ' An existing file for the first invoice makes Generuj ask whether to overwrite it.
        File.WriteAllText(Plik(f, "FS 1/MAG"), "stary")
        Zaznacz(f, "FS 1/MAG", "FS 2/MAG")
        ' Answering No keeps the old file and ends the whole batch, so only one question is asked
        ' and FS 2/MAG is never written.
        Dim teksty As List(Of String) = Generuj(f, DialogResult.No)
        Assert.Contains("Czy go nadpisać", Assert.Single(teksty))
        Assert.Equal("stary", File.ReadAllText(Plik(f, "FS 1/MAG")))
        Assert.False(File.Exists(Plik(f, "FS 2/MAG")))
    End Sub

    <Fact>
    Public Sub Generuj_WithWolnySerwer_RunsTheSecondItemQuery_WithTheProductSymbol()
        Dim f As Form1 = Przygotuj()
        Zaznacz(f, "FS 1/MAG")
        Microsoft.Win32.Registry.SetValue(Klucz, "WolnySerwer", "1")
        Try
            Assert.Empty(Generuj(f))
        Finally
            ' Deleted even if the export fails, so later tests run the first item query.
            Microsoft.Win32.Registry.CurrentUser.OpenSubKey("Software\GET IT\FSInsert2Mitaria", True).DeleteValue("WolnySerwer")
        End Try
        Dim pozycje As String() = CzytajPlik(f, "FS 1/MAG").Skip(9).Take(3).ToArray
        ' Example: code 100023456789 in the first column becomes APAP500, padded to the same
        ' width; every other column must stay as in PozycjeFS1.
        Assert.Equal(PozycjeFS1.Select(Function(l) l.Replace(" 100023456789 ", " APAP500      ").Replace(" 100098765432 ", " WITC1000     ")).OrderBy(Function(l) l), pozycje.OrderBy(Function(l) l))
    End Sub
End Class
