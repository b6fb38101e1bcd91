' Lists the sales documents of one warehouse within a date range in a grid, and writes each ticked
' document as a fixed-width text invoice file in a chosen folder. When the form is shown, it runs
' the license check, database selection, connection setup and user login. Then init_form loads
' warehouses, company data, custom-field captions and saved settings, and sets inited, so the
' date, warehouse and refresh handlers begin calling data_refresh. data_refresh rebinds the grid
' to the dokumenty table. bt_generuj_Click walks the ticked rows and calls zapisz_plik for each
' document, which queries the header and lines and writes the file, while shared demo fields limit
' export by issue date.
Imports System.IO

Public Class Form1
    Public Const reg_proj As String = "Eksport FS w formacie MITARIA-TXT"
    Public Const Reg_Proj_XML As String = "FSInsert2Mitaria"
    ''' <summary>
    ''' Version text kept next to the project names; nothing in this file reads it.
    ''' </summary>
    Public Shared Reg_Proj_Wersja As String = "1.02c   19.09.2013"

    ''' <summary>
    ''' Connection settings and user identity, filled step by step in Form1_Shown before any query
    ''' runs; every SQL call here uses its SqlConn.
    ''' </summary>
    Public Myconn As StructBazaSQL_NonCOM

    ''' <summary>
    ''' Tax number passed to SprawdzNip in Form1_Shown; when not in demo mode, the connected company
    ''' must match it or the program ends.
    ''' </summary>
    Public Shared oknip As String = "111-11-11-111"
    Public Shared licnazwa As String = "Wersja Demonstracyjna"
    ''' <summary>
    ''' When True, bt_generuj_Click refuses documents issued after DemoData; Form1_Shown clears it
    ''' if the database belongs to the demo tax number.
    ''' </summary>
    Public Shared demo As Boolean = False
    Public Shared DemoData As DateTime = CDate("2013/10/17")

    Public Shared Licencja_Numer As Integer = 0
    Public Shared WersjaUprawenien As Integer = 100
    Public Shared SerwisInsert As Boolean = False
    Public Shared Login_Serwis As String = ""

    Public Shared ProgramNumer As Byte = 26
    Public Shared comrun As Boolean = False

    Public Shared Data_Waznosci_Hasla As Date
    Public Shared Liczba_Stanowisk As Integer
    Public Shared Haslo_Serwis As String
    Public Shared Master_Haslo_Serwis As String

    ''' <summary>
    ''' Stays False until init_form finishes, so the control events fired while init_form sets up
    ''' the combo and date pickers do not start a refresh on a half-built form.
    ''' </summary>
    Public inited As Boolean = False
    ''' <summary>
    ''' magazyn rows line up one-to-one with mgx_combo items, so data_refresh turns the combo's
    ''' SelectedIndex straight into a mag_id.
    ''' </summary>
    Public magazyn As New DataTable
    Public dokumenty As New DataTable
    Public pozycje As New DataTable
    Public DTDaneFirmy As New DataTable
    Public dane_firmy As String
    ''' <summary>
    ''' Saved program settings: VStr1 is the export folder, VInt1 and VInt2 pick the contractor and
    ''' product custom fields used in the export.
    ''' </summary>
    Public konf As Konfiguracja_RALSAZA
    ''' <summary>
    ''' Caption arrays built in init_form from the database names of the eight custom fields;
    ''' KhPolaWlasne has indexes 0 to 7, TwPolaWlasne 0 to 8.
    ''' </summary>
    Public KhPolaWlasne() As String
    Public TwPolaWlasne() As String
    ''' <summary>
    ''' Column names spliced into the export SQL: KhPoleWybr supplies IdentDost in the header,
    ''' TwPoleWybr supplies KodBLOZ12 on each line; both empty until init_form sets them.
    ''' </summary>
    Public KhPoleWybr As String = ""
    Public TwPoleWybr As String = ""
    Public WzKhPolaWlasne() As String = {"Pole Własne 1", "Pole Własne 2", "Pole Własne 3", "Pole Własne 4", _
                                         "Pole Własne 5", "Pole Własne 6", "Pole Własne 7", "Pole Własne 8"}
    ''' <summary>
    ''' Unlike the contractor list, entry 0 here means no custom product field, so the product field
    ''' numbers 1 to 8 match their index.
    ''' </summary>
    Public WzTwPolaWlasne() As String = {"Brak obsługi kodu BLOZ-12", "Pole Własne 1", "Pole Własne 2", "Pole Własne 3", "Pole Własne 4", _
                                         "Pole Własne 5", "Pole Własne 6", "Pole Własne 7", "Pole Własne 8"}

    ''' <summary>
    ''' Each filter change reloads the grid at once, which drops any ticks the user has made.
    ''' </summary>
    Private Sub dt1_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dt1.ValueChanged
        If inited Then data_refresh()
    End Sub

    Private Sub dt2_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles dt2.ValueChanged
        If inited Then data_refresh()
    End Sub

    Private Sub Odswiez_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles Odswiez.LinkClicked
        If inited Then data_refresh()
    End Sub
    ''' <summary>
    ''' Exports every ticked row, stopping at the first file that fails; demo-limited rows are
    ''' reported and skipped without stopping the loop.
    ''' </summary>
    Private Sub bt_generuj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_generuj.Click
        Dim row As DataGridViewRow
        Dim flag_ok As Boolean = True
        If dane.Rows.Count <= 0 Then
            TipShowUni(bt_generuj, ToolTip1, "Brak danych", True)
            Exit Sub
        End If
        ' KhPoleWybr stays empty when the saved VInt1 is negative; TwPoleWybr is never empty after
        ' init_form because of its "__!__" marker.
        If KhPoleWybr.Trim.Length = 0 Or TwPoleWybr.Trim.Length = 0 Then
            TipShowUni(bt_generuj, ToolTip1, "Skonfiguruj program", True)
            Exit Sub
        End If

        For Each row In dane.Rows
            ' The zaznacz column comes from the query as bit 0, so only rows the user ticked in
            ' the grid are True here.
            If CBool(row.Cells("zaznacz").Value) Then
                If demo AndAlso row.Cells("dok_DataWyst").Value > DemoData Then
                    blad("Dokument " + row.Cells("dok_NrPelny").Value + " nie może zostać wyeksportowany. Ograniczenia wersji demonstracyjnej. Możliwy jest eksport dokumentów wcześniejszych niż " + dt2str(DemoData, Daty2StrEnum.Dt2StrPolska), Nothing, Nothing, Nothing)
                ElseIf Not zapisz_plik(row, tx_folder.Text) Then
                    flag_ok = False
                    Exit For
                End If
            End If
        Next
        If flag_ok Then
            tipshow(bt_generuj, "Wygenerowane....")
        Else
            tipshow(bt_generuj, "Błąd...")
        End If
    End Sub

    Private Sub bt_zamknij_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_zamknij.Click
        Me.Close()
    End Sub

    Private Sub bt_dir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_dir.Click
        Dim fDialog As New System.Windows.Forms.FolderBrowserDialog
        fDialog.ShowNewFolderButton = True
        fDialog.SelectedPath = tx_folder.Text.Trim
        fDialog.Description = "Wybierz katalog do eksportu"
        ' An empty selection keeps the previous folder text.
        If fDialog.ShowDialog = Windows.Forms.DialogResult.OK And fDialog.SelectedPath.Trim.Length > 0 Then
            tx_folder.Text = fDialog.SelectedPath.Trim
        End If
        fDialog.Dispose()

    End Sub
    ''' <summary>
    ''' Returns True only if warehouses, company data and both custom-field caption sets load;
    ''' inited is set to True either way, so the handlers work even after a partial failure.
    ''' </summary>
    Public Function init_form() As Boolean
        Dim ok As Boolean = False
        Dim ii As Integer
        Dim mag_ix As Integer = -1
        Dim dt As New DataTable
        ' Settings are read for this program's number, so each program keeps its own export folder
        ' and field choices.
        konf = New Konfiguracja_RALSAZA(Myconn.SqlConn, SystemRodzajDatEnum.Konfiguracja, ProgramNumer)

        mgx_combo.Items.Clear()
        If sql_Select(Myconn.SqlConn, True, magazyn, "SELECT mag_id, mag_Symbol+' - '+mag_nazwa as mag_nz, mag_Glowny FROM dbo.sl_Magazyn WHERE mag_status=1 ORDER BY mag_symbol", "Błąd odczytu danych magazynów", Nothing, 1500) Then
            For ii = 0 To magazyn.Rows.Count - 1
                Me.mgx_combo.Items.Add(magazyn.Rows(ii).Item("mag_nz"))
                ' If several warehouses are flagged as main, the last one wins; if none is
                ' flagged, mag_ix stays -1 and the combo is left without a selection.
                If CBool(magazyn.Rows(ii).Item("mag_Glowny")) Then
                    mag_ix = ii
                End If
            Next ii
            ' This fires SelectedIndexChanged, but inited is still False, so the grid is loaded
            ' only by the explicit data_refresh call below.
            mgx_combo.SelectedIndex = mag_ix

            dt2.Value = DateTime.Today
            ' Default range is the last 30 days up to today, e.g. today 15th of a month, dt1 about
            ' a month earlier.
            dt1.Value = DateTime.Today.AddDays(-30)
            ok = data_refresh()
            ' An empty saved folder falls back to the user's desktop.
            If konf.VStr1.Trim.Length = 0 Then
                tx_folder.Text = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
            Else
                tx_folder.Text = konf.VStr1.Trim
            End If
            If ok And sql_Select(Myconn.SqlConn, True, DTDaneFirmy, "SELECT adr_Nazwa, adr_NazwaPelna, adr_NIP, adr_Adres, adr_Kod, adr_Miejscowosc, adr_telefon FROM dbo.adr__Ewid WHERE adr_typAdresu=8", "Błąd odczytu danych podmiotu", Nothing, 1500) Then
                ' The export header needs exactly one company address row of type 8; zero or
                ' several rows mark init as failed without a message here.
                If DTDaneFirmy.Rows.Count = 1 Then
                    ' Line breaks in the full name become spaces and one pass collapses double
                    ' spaces, so the name fits the one-line ". " row in the file.
                    dane_firmy = DTDaneFirmy.Rows(0)("adr_NazwaPelna").ToString.Trim.Replace(vbLf, " ").Replace(vbCr, " ").Replace("  ", " ")
                    Me.Text = reg_proj + " - " + Myconn.GTNazwaPodmiotu
                Else
                    ok = False
                End If
            End If
        End If

        If ok Then
            ok = sql_Select(Myconn.SqlConn, ok, dt, "SELECT khp_Nazwa1, khp_Nazwa2, khp_Nazwa3, khp_Nazwa4, khp_Nazwa5, khp_Nazwa6, khp_Nazwa7, khp_Nazwa8 from kh_parametrG", "Błąd ustawienia odczytu danych pól własnych kontrahentów.", Nothing, 1500)
            ' KhPolaWlasne now refers to the same array as WzKhPolaWlasne, so the loop below
            ' writes the database captions into that array too.
            KhPolaWlasne = WzKhPolaWlasne
            If dt.Rows.Count = 0 Then
                blad("Błąd ustawienia odczytu danych pól własnych kontrahentów.", Nothing, Nothing, Nothing)
                ok = False
                KhPolaWlasne = WzKhPolaWlasne
            Else
                For ii = 1 To 8
                    ' Builds captions like "Pole Własne 3: Region" when field 3 has a name, or
                    ' just "Pole Własne 3" when the name is null or blank.
                    KhPolaWlasne(ii - 1) = "Pole Własne " + ii.ToString + IIf(IsDBNull(dt.Rows(0)("khp_Nazwa" + ii.ToString)), "", IIf(dt.Rows(0)("khp_Nazwa" + ii.ToString).ToString.Trim.Length > 0, ": " + dt.Rows(0)("khp_Nazwa" + ii.ToString), ""))
                Next ii
            End If
        End If
        ' Reuses dt, so the contractor field result is replaced; the current ok flag is passed
        ' into the call.
        ok = sql_Select(Myconn.SqlConn, ok, dt, "SELECT twp_Nazwa1, twp_Nazwa2, twp_Nazwa3, twp_Nazwa4, twp_Nazwa5, twp_Nazwa6, twp_Nazwa7, twp_Nazwa8 from tw_parametr", "Błąd odczytu ustawień danych pól własnych towarów.", Nothing, 1500)
        TwPolaWlasne = WzTwPolaWlasne
        If ok Then
            If dt.Rows.Count = 0 Then
                blad("Błąd odczytu ustawień danych pól własnych towarów.", Nothing, Nothing, Nothing)
                ok = False
                TwPolaWlasne = WzTwPolaWlasne
            Else
                For ii = 1 To 8
                    ' Writes indexes 1 to 8, leaving entry 0 as the no-field option.
                    TwPolaWlasne(ii) = "Pole Własne " + ii.ToString + IIf(IsDBNull(dt.Rows(0)("twp_Nazwa" + ii.ToString)), "", IIf(dt.Rows(0)("twp_Nazwa" + ii.ToString).ToString.Trim.Length > 0, ": " + dt.Rows(0)("twp_Nazwa" + ii.ToString), ""))
                Next ii
            End If
        End If
        If konf.VInt1 >= 0 Then
            ' VInt1 is zero-based: a saved 2 gives "kh_Pole3".
            KhPoleWybr = "kh_Pole" + (konf.VInt1 + 1).ToString
        End If
        If konf.VInt2 > 0 Then
            ' VInt2 is already the field number because index 0 is the no-field option; 0 or less
            ' selects the "__!__" marker, which makes zapisz_plik export tw_symbol instead.
            TwPoleWybr = "tw_Pole" + konf.VInt2.ToString
        Else
            TwPoleWybr = "__!__"
        End If

        inited = True
        init_form = ok
    End Function

    ''' <summary>
    ''' Rebuilds the grid from scratch: unbinds, drops the old columns, loads the issued documents
    ''' for the selected warehouse and date range, then shows and formats only six columns. Returns
    ''' the query's success flag.
    ''' </summary>
    Private Function data_refresh() As Boolean
        Dim cmd As String
        Dim ii As Integer

        ' Unbinding first keeps the old column layout from surviving into the new binding.
        dane.DataSource = Nothing
        dane.Columns.Clear()
        dane.Rows.Clear()

        ' The constant bit column gives every row an unticked checkbox that the user can change;
        ' kat_Nazwa falls back to "brak" for documents without a category.
        cmd = "SELECT cast (0 as bit) as zaznacz, dok_id, dok_nr, dok_DataWyst, dok_nrPelny, dok_PlatnikId, dok_PlatTermin, adrh_nazwa, dok_WartBrutto, isnull (kat_Nazwa,'brak') as kateg"
        cmd = cmd + " FROM dbo.dok__Dokument INNER JOIN dbo.adr_Historia ON adrh_id=dok_PlatnikAdreshId LEFT JOIN dbo.sl_Kategoria ON kat_id=dok_KatId"
        ' Only documents of type 2 are listed; the warehouse id comes from the magazyn row at the
        ' combo's index, so the combo must have a selection before this runs.
        cmd = cmd + " WHERE dok_typ=2 and dok_magId=" + magazyn.Rows(mgx_combo.SelectedIndex)("mag_id").ToString + " and dok_DataWyst BETWEEN " + dt2str(dt1.Value, Daty2StrEnum.Dt2StrSQL) + " AND " + dt2str(dt2.Value, Daty2StrEnum.Dt2StrSQL)
        cmd = cmd + " ORDER BY dok_datawyst, dok_nr"
        data_refresh = sql_Select(Myconn.SqlConn, True, dokumenty, cmd, "Błąd odczytu danych dokumentów", Nothing, 1500)
        If data_refresh Then
            dane.DataSource = dokumenty

            ' All columns start hidden and read-only; the blocks below turn on the visible ones
            ' and leave only zaznacz editable, while dok_id stays hidden but is read by
            ' zapisz_plik.
            For ii = 0 To dane.Columns.Count - 1
                dane.Columns(ii).Visible = False
                dane.Columns(ii).ReadOnly = True
            Next ii

            ' Column lookup by name may be case-sensitive (Mono), so names are spelled as the query
            ' spells them.
            dane.Columns("zaznacz").Visible = True
            dane.Columns("zaznacz").Width = 70
            dane.Columns("zaznacz").ReadOnly = False
            dane.Columns("zaznacz").HeaderText = "Zaznacz"
            dane.Columns("zaznacz").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dane.Columns("zaznacz").DisplayIndex = 1

            dane.Columns("dok_DataWyst").Visible = True
            dane.Columns("dok_DataWyst").Width = 80
            dane.Columns("dok_DataWyst").HeaderText = "Data Wyst."
            dane.Columns("dok_DataWyst").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dane.Columns("dok_DataWyst").DisplayIndex = 2

            dane.Columns("dok_nrPelny").Visible = True
            dane.Columns("dok_nrPelny").Width = 130
            dane.Columns("dok_nrPelny").HeaderText = "Numer dokumentu"
            dane.Columns("dok_nrPelny").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dane.Columns("dok_nrPelny").DisplayIndex = 3

            dane.Columns("adrh_nazwa").Visible = True
            dane.Columns("adrh_nazwa").Width = 380
            dane.Columns("adrh_nazwa").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dane.Columns("adrh_nazwa").HeaderText = "Firma"
            dane.Columns("adrh_nazwa").DisplayIndex = 4

            dane.Columns("dok_WartBrutto").Visible = True
            dane.Columns("dok_WartBrutto").Width = 150
            ' Group separators and two decimals, e.g. 1234567.8 shown as 1 234 567,80 under a
            ' Polish culture.
            dane.Columns("dok_WartBrutto").DefaultCellStyle.Format = "###,###,###,##0.00"
            dane.Columns("dok_WartBrutto").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            dane.Columns("dok_WartBrutto").HeaderText = "Wart. Brutto"
            dane.Columns("dok_WartBrutto").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dane.Columns("dok_WartBrutto").DisplayIndex = 5

            dane.Columns("kateg").Visible = True
            dane.Columns("kateg").Width = 100
            dane.Columns("kateg").HeaderText = "Kategoria"
            dane.Columns("kateg").HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
            dane.Columns("kateg").DisplayIndex = 6

            dane.DataSource = dokumenty
            dane.Refresh()
            Me.Refresh()
        End If
    End Function

    Private Sub mgx_combo_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mgx_combo.SelectedIndexChanged
        If inited Then data_refresh()
    End Sub

    ''' <summary>
    ''' Trims txt, cuts it to length characters and right-pads with spaces, so every field in the
    ''' export has a fixed width: "AB " with length 5 gives "AB   ", and "ABCDEFG" with length 5
    ''' gives "ABCDE".
    ''' </summary>
    Public Function strFixLeng(ByVal txt As String, ByVal length As Integer) As String
        Return Strings.Left(txt.Trim, length) + Space(length - Strings.Left(txt.Trim, length).Length)
    End Function
    ''' <summary>
    ''' Writes one document as a text file and returns False on any query, data or write failure or
    ''' when overwrite is declined. It first reads the header with the configured contractor field,
    ''' then the lines using one of two queries, and writes a seller block, a header row and one
    ''' fixed-width row per line.
    ''' </summary>
    Private Function zapisz_plik(ByVal dv As DataGridViewRow, ByVal folder As String) As Boolean
        Dim pozwiaz As New DataTable
        Dim dok As New DataTable
        Dim plik As String
        Dim cp As Integer
        Dim dri As DataRow
        Dim cmd As String
        Dim ok As Boolean = True
        Dim sw As StreamWriter = Nothing
        Dim intDokId As Integer

        intDokId = dv.Cells("dok_id").Value
        ' The LEFT JOIN keeps the header when the payer has no contractor record; IdentDost is
        ' then null and is written as spaces.
        cmd = "SELECT dok_id, dok_Typ, dok_Podtyp, dok_MagId, dok_Nr, dok_NrPelny, dok_DataWyst, dok_DataMag, dok_PlatTermin, " + KhPoleWybr + " as IdentDost"
        cmd = cmd + " FROM dbo.dok__Dokument LEFT JOIN dbo.kh__kontrahent ON dok_PlatnikId=kh_id WHERE dok_id=" + intDokId.ToString
        ok = sql_Select(Myconn.SqlConn, True, dok, cmd, "Bład odczytu nagłówka dokumentu", Nothing, 1500)

        ' A registry value WolnySerwer equal to "1" selects the simpler query, which reads
        ' quantities and batches directly through per-line warehouse movements; any other value
        ' uses the aggregated query.
        If My.Computer.Registry.GetValue("HKEY_CURRENT_USER\Software\GET IT\FSInsert2Mitaria", "WolnySerwer", "") = "1" Then
            ' Prices after discount follow the document's price type. With dok_CenyTyp 1, net is
            ' the base, e.g. net 10.00 with 5 percent discount gives 9.50. Otherwise net is taken
            ' from the discounted gross: gross 12.30, discount 0, VAT 23 gives 12.30/1.23 = 10.00.
            ' Line values multiply the quantity by the already rounded unit price before rounding
            ' again. This branch always exports tw_symbol as KodBLOZ12.
            cmd = "SELECT D.dok_Id, D.dok_NrPelny, P.ob_Id, P.ob_DokHanLp, ISNULL (MR.mr_Ilosc, P.ob_Ilosc) as ob_Ilosc, dostawy.ob_NumerSeryjny, dostawy.ob_Termin, MR.mr_SeriaId, " _
                    + vbNewLine + _
                    "          P.ob_CenaNetto as ob_CenaNetto, P.ob_CenaBrutto as ob_CenaBrutto, P.ob_CenaWaluta as ob_CenaWaluta, " _
                    + vbNewLine + _
                    "          P.ob_Rabat, CASE WHEN dok_CenyTyp=1 THEN ROUND (P.ob_CenaNetto*(100-P.ob_Rabat)/100,2) ELSE ROUND (ROUND (P.ob_CenaBrutto*(100-P.ob_Rabat)/100,2)/(1+P.ob_VatProc/100),2) END as ob_CenaNettoPoR, " _
                    + vbNewLine + _
                    "          CASE WHEN dok_CenyTyp=0 THEN ROUND (P.ob_CenaBrutto*(100-P.ob_Rabat)/100,2) ELSE ROUND (ROUND (P.ob_CenaNetto*(100-P.ob_Rabat)/100,2)*(1+P.ob_VatProc/100),2) END as ob_CenaBruttoPoR, " _
                    + vbNewLine + _
                    "          ROUND (P.ob_CenaWaluta*(100-P.ob_Rabat)/100,2) as ob_CenaWalutaPoR, " _
                    + vbNewLine + _
                    "       " + vbTab + "  CASE WHEN dok_CenyTyp=1 THEN ROUND (ISNULL (MR.mr_Ilosc, P.ob_Ilosc)*ROUND(P.ob_CenaNetto*(100-P.ob_Rabat)/100,2),2) ELSE ROUND (ROUND (ISNULL (MR.mr_Ilosc, P.ob_Ilosc)*ROUND(P.ob_CenaBrutto*(100-P.ob_Rabat)/100,2),2)*100/(100+P.ob_VatProc),2)  END as ob_WartNettoPoR, " _
                    + vbNewLine + _
                    "       " + vbTab + "  CASE WHEN dok_CenyTyp=0 THEN ROUND (ISNULL (MR.mr_Ilosc, P.ob_Ilosc)*ROUND(P.ob_CenaBrutto*(100-P.ob_Rabat)/100,2),2) ELSE ROUND (ROUND (ISNULL (MR.mr_Ilosc, P.ob_Ilosc)*ROUND(P.ob_CenaNetto*(100-P.ob_Rabat)/100,2),2)*(100+P.ob_VatProc)/100,2) END as ob_WartBruttoPoR, " _
                    + vbNewLine + _
                    "          P.ob_WartNetto as WartNettoFSPozycji, P.ob_WartVat as WartVatFSPozycji, " _
                    + vbNewLine + _
                    "          P.ob_WartBrutto as WartBruttoFSPozycji, P.ob_WartMag as KosztFSPozycji, " _
                    + vbNewLine + _
                    "          P.ob_VatProc, P.ob_jm, V.ob_TowId, tw_symbol, tw_nazwa, tw_pkwiu, tw_PodstKodKresk, T.tw_symbol as KodBLOZ12 " _
                    + vbNewLine + _
                    "FROM dbo.vwZstSprzWgKhnt V INNER JOIN dbo.dok__Dokument D ON D.dok_id=V.dok_id " _
                    + vbNewLine + _
                    "INNER JOIN dbo.dok_Pozycja P ON V.ob_id=P.ob_id " _
                    + vbNewLine + _
                    "LEFT JOIN dbo.tw__towar T ON P.ob_TowId=T.tw_id LEFT JOIN dbo.dok_MagRuch MR ON MR.mr_PozId=V.ob_id " _
                    + vbNewLine + _
                    "LEFT JOIN dbo.dok_MagRuch MD ON MD.mr_id=MR.mr_SeriaId " _
                    + vbNewLine + _
                    "LEFT JOIN dbo.dok_Pozycja Dostawy ON MD.mr_PozId=Dostawy.ob_id " _
                    + vbNewLine

        Else
            ' DOSTAWY sums signed movement quantities per position and source batch, so a line
            ' taken from two batches yields two rows, each with its own quantity, expiry date and
            ' serial number. CENY sums prices and signed values per position. In both subqueries,
            ' PS maps a position onto the one it points to through ob_DoId, for documents whose
            ' type is outside the listed set, so linked positions are counted with the original
            ' line. When TwPoleWybr is the "__!__" marker, tw_symbol is exported instead of a
            ' custom field.
            cmd = "SELECT D.dok_Id, D.dok_NrPelny, P.ob_Id, P.ob_DokHanLp, ISNULL (dostawy.ob_IloscDostaw, P.ob_Ilosc) as ob_Ilosc, dostawy.ob_NumerSeryjny, dostawy.ob_Termin, dostawy.mr_SeriaId, " _
                    + vbNewLine + _
                    "          ceny.ob_CenaN as ob_CenaNetto, ceny.ob_CenaB as ob_CenaBrutto, ceny.ob_CenaW as ob_CenaWaluta, " _
                    + vbNewLine + _
                    "          P.ob_Rabat, CASE WHEN dok_CenyTyp=1 THEN ROUND (ceny.ob_CenaN*(100-P.ob_Rabat)/100,2) ELSE ROUND (ROUND (ceny.ob_CenaB*(100-P.ob_Rabat)/100,2)/(1+P.ob_VatProc/100),2) END as ob_CenaNettoPoR, " _
                    + vbNewLine + _
                    "          CASE WHEN dok_CenyTyp=0 THEN ROUND (ceny.ob_CenaB*(100-P.ob_Rabat)/100,2) ELSE ROUND (ROUND (ceny.ob_CenaN*(100-P.ob_Rabat)/100,2)*(1+P.ob_VatProc/100),2) END as ob_CenaBruttoPoR, " _
                    + vbNewLine + _
                    "          ROUND (ceny.ob_CenaW*(100-P.ob_Rabat)/100,2) as ob_CenaWalutaPoR, " _
                    + vbNewLine + _
                    "       " + vbTab + "  CASE WHEN dok_CenyTyp=1 THEN ROUND (ISNULL (dostawy.ob_IloscDostaw, P.ob_Ilosc)*ROUND(ceny.ob_CenaN*(100-P.ob_Rabat)/100,2),2) ELSE ROUND (ROUND (ISNULL (dostawy.ob_IloscDostaw, P.ob_Ilosc)*ROUND(ceny.ob_CenaB*(100-P.ob_Rabat)/100,2),2)*100/(100+P.ob_VatProc),2)  END as ob_WartNettoPoR, " _
                    + vbNewLine + _
                    "       " + vbTab + "  CASE WHEN dok_CenyTyp=0 THEN ROUND (ISNULL (dostawy.ob_IloscDostaw, P.ob_Ilosc)*ROUND(ceny.ob_CenaB*(100-P.ob_Rabat)/100,2),2) ELSE ROUND (ROUND (ISNULL (dostawy.ob_IloscDostaw, P.ob_Ilosc)*ROUND(ceny.ob_CenaN*(100-P.ob_Rabat)/100,2),2)*(100+P.ob_VatProc)/100,2) END as ob_WartBruttoPoR, " _
                    + vbNewLine + _
                    "          ceny.ob_WartN as WartNettoFSPozycji, ceny.ob_WartV as WartVatFSPozycji, " _
                    + vbNewLine + _
                    "          ceny.ob_WartB as WartBruttoFSPozycji, ceny.ob_WartM as KosztFSPozycji, " _
                    + vbNewLine + _
                    "          P.ob_VatProc, P.ob_jm, ob_TowId, tw_symbol, tw_nazwa, tw_pkwiu, tw_PodstKodKresk, " + IIf(TwPoleWybr.Trim = "__!__", "T.tw_symbol", TwPoleWybr) + " as KodBLOZ12" + vbNewLine + _
                    "FROM dok__Dokument D INNER JOIN dok_Pozycja P ON D.dok_id=P.ob_DokHanId LEFT JOIN tw__towar T ON P.ob_TowId=T.tw_id " _
                    + vbNewLine + _
                    "LEFT JOIN ( " _
                    + vbNewLine + _
                    "  SELECT ISNULL (PS.ob_Id,PZ.ob_Id) as ob_id_mr, SUM (ZZ.Mr_Ilosc*PZ.ob_Znak) as ob_IloscDostaw, SE.ob_Termin, SE.ob_NumerSeryjny, ZZ.mr_SeriaId " _
                    + vbNewLine + _
                    "  FROM dbo.dok_Pozycja PZ INNER JOIN dbo.dok__dokument DTM ON DTM.dok_id=ISNULL (PZ.ob_DokHanId,PZ.ob_DokMagId) " _
                    + vbNewLine + _
                    "  INNER JOIN dok_MagRuch ZZ ON PZ.ob_Id=ZZ.mr_PozId INNER JOIN dok_MagRuch SS ON ZZ.mr_SeriaId=SS.mr_Id INNER JOIN dok_Pozycja SE ON SS.mr_PozId=SE.ob_Id " _
                    + vbNewLine + _
                    "  LEFT JOIN (SELECT P2.ob_id, P2.ob_DoId FROM dbo.dok_Pozycja P2 INNER JOIN dbo.dok__Dokument D2 ON D2.dok_id=ISNULL (P2.ob_DokHanId,P2.ob_DokMagId) WHERE P2.ob_DoId IS NOT NULL AND D2.dok_typ NOT IN (5,6,9,12,13,14,15,16)) AS PS ON PZ.ob_id=PS.ob_DoId " _
                    + vbNewLine + _
                    "  WHERE ISNULL (PS.ob_Id,PZ.ob_Id) IN (SELECT ob_id FROM dok__Dokument D INNER JOIN dok_Pozycja P ON D.dok_id=P.ob_DokHanId WHERE dok_id=" + intDokId.ToString + ") " _
                    + vbNewLine + _
                    "  GROUP by ISNULL (PS.ob_Id,PZ.ob_Id), ZZ.mr_SeriaId, SE.ob_Termin, SE.ob_NumerSeryjny " _
                    + vbNewLine + _
                    ") as DOSTAWY ON DOSTAWY.ob_id_mr=P.ob_id " _
                    + vbNewLine + _
                    "LEFT JOIN ( " _
                    + vbNewLine + _
                    "  SELECT ISNULL (PS.ob_Id,PZ.ob_Id) as ob_id_cen, SUM (PZ.ob_CenaWaluta) as ob_CenaW, SUM (PZ.ob_CenaNetto) as ob_CenaN, SUM (PZ.ob_CenaBrutto) as ob_CenaB, SUM (PZ.ob_WartNetto*PZ.ob_znak) as ob_WartN, SUM (PZ.ob_WartVat*PZ.ob_znak) as ob_WartV, SUM (PZ.ob_WartBrutto*PZ.ob_znak) as ob_WartB, SUM (PZ.ob_WartMag*PZ.ob_znak) as ob_WartM " _
                    + vbNewLine + _
                    "  FROM dbo.dok_Pozycja PZ INNER JOIN dbo.dok__dokument DTM ON DTM.dok_id=ISNULL (PZ.ob_DokHanId,PZ.ob_DokMagId) " _
                    + vbNewLine + _
                    "  LEFT JOIN (SELECT P2.ob_id, P2.ob_DoId FROM dbo.dok_Pozycja P2 INNER JOIN dbo.dok__Dokument D2 ON D2.dok_id=ISNULL (P2.ob_DokHanId,P2.ob_DokMagId) WHERE P2.ob_DoId IS NOT NULL AND D2.dok_typ NOT IN (5,6,9,12,13,14,15,16)) AS PS ON PZ.ob_id=PS.ob_DoId " _
                    + vbNewLine + _
                    "  WHERE ISNULL (PS.ob_Id,PZ.ob_Id) IN (SELECT ob_id FROM dok__Dokument D INNER JOIN dok_Pozycja P ON D.dok_id=P.ob_DokHanId WHERE dok_id=" + intDokId.ToString + ") GROUP by ISNULL (PS.ob_Id,PZ.ob_Id) " _
                    + vbNewLine + _
                    ") as CENY ON CENY.ob_id_cen=P.ob_id " _
                    + vbNewLine
        End If
        ' Both query variants end with a line break, so this WHERE can be appended to either;
        ' ordering by the invoice line number keeps the file in invoice order.
        cmd = cmd + "WHERE D.dok_Id=" + intDokId.ToString + vbNewLine
        cmd = cmd + " ORDER BY ob_DokHanLp " + vbNewLine

        ok = sql_Select(Myconn.SqlConn, ok, pozwiaz, cmd, "Błąd ładowania danych faktury", Nothing, 1500)
        ' The header query must return exactly one row; fewer or more aborts without writing a
        ' file.
        If Not ok Or Not dok.Rows.Count = 1 Then
            Return False
        End If
        If pozwiaz.Rows.Count = 0 Then
            blad("Brak danych faktury", Nothing, Nothing, Nothing)
            Return False
        End If

        ' Slashes in the document number would create subfolders, so they become underscores, e.g.
        ' "FS 12/A" gives "Faktura_FS 12_A.KT1".
        plik = Path.Combine(folder, "Faktura_" + dv.Cells("dok_nrPelny").Value.ToString.Replace("\", "_").Replace("/", "_") + ".KT1")

        If File.Exists(plik) Then
            ' The default button is No, so pressing Enter keeps the existing file and makes the
            ' export stop.
            If MsgBox("Podany plik " + plik + " istnieje." + vbNewLine + "Czy go nadpisać ?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, "Pytanie") = MsgBoxResult.No Then
                Return False
            End If
        End If
        Try
            ' Code page 1250 keeps Polish letters as single bytes, so the fixed column widths hold
            ' in bytes as well as characters.
            sw = New StreamWriter(plik, False, System.Text.Encoding.GetEncoding(1250))
            ' Seller lines start with ". ", the marker the footer line also uses, and they are
            ' written only when company data loaded.
            If DTDaneFirmy.Rows.Count >= 1 Then
                dri = DTDaneFirmy.Rows(0)
                sw.WriteLine(". Sprzedawca:")
                sw.WriteLine(". " + dane_firmy)
                sw.WriteLine(". " + dri.Item("adr_Adres").ToString.Replace(vbCr, " ").Replace(vbLf, " ").Trim.Replace("  ", " "))
                sw.WriteLine(". " + dri.Item("adr_kod") + " " + dri.Item("adr_Miejscowosc"))
                sw.WriteLine(". NIP: " + dri.Item("adr_NIP") + " tel. " + dri.Item("adr_telefon"))
                sw.WriteLine(".")
            End If
            dri = dok.Rows(0)
            sw.WriteLine("-DataWystawienia-DataSprzedazy-IdentDostawcy------------IdentOdbiorcy-TerminPlatnosci-StandardPL-SymbolDokumentu-----------")
            ' Missing dates are written as eight spaces so the following fields stay in their
            ' columns.
            sw.Write("     " + dt2str(dri.Item("dok_DataWyst"), Daty2StrEnum.yyMMdd_kropka) + "       " + If(IsDBNull(dri.Item("dok_DataMag")), "        ", dt2str(dri.Item("dok_DataMag"), Daty2StrEnum.yyMMdd_kropka)) + "   ")
            sw.Write(dri.Item("IdentDost").ToString.Trim + Space(24 - dri.Item("IdentDost").ToString.Trim.Length) + "                   " + If(IsDBNull(dri.Item("dok_PlatTermin")), "        ", dt2str(dri.Item("dok_PlatTermin"), Daty2StrEnum.yyMMdd_kropka)))
            ' The constant 1 fills the StandardPL column; the document number is padded to 25
            ' characters.
            sw.WriteLine("         1     " + strFixLeng(dri.Item("dok_NrPelny").ToString.Trim, 25) + " ")
            sw.WriteLine("-KSBLOZ-------NazwaTowaru-----------------------------------CenaTransBU-----CenaTrans-------Ilosc------VAT--CenaDetal-------DataWaznosci--Seria-----------SymbolSWW------BCenaTransBU----BCenaTrans------RCeny--KodKreskowy-----")
            For cp = 0 To pozwiaz.Rows.Count - 1
                dri = pozwiaz.Rows(cp)
                ' Each value is padded to the width of its heading in the column line above;
                ' decimals are formatted with two places and any comma turned into a dot, so the
                ' output does not depend on the Windows decimal separator.
                sw.Write(" " + strFixLeng(dri.Item("KodBLOZ12").ToString.Trim, 12) + " " + strFixLeng(dri.Item("tw_nazwa").ToString.Trim, 45) + " ")
                sw.Write(strFixLeng(CDec(dri.Item("ob_CenaNetto")).ToString("0.00"), 15).Replace(",", ".") + " ")
                sw.Write(strFixLeng(CDec(dri.Item("ob_CenaNettoPoR")).ToString("0.00"), 15).Replace(",", ".") + " ")
                ' Quantity is formatted to a width of at most 10 with two decimals, e.g. 3 becomes
                ' "3.00      ".
                sw.Write(strFixLeng(CDec(dri.Item("ob_ilosc")).ToString("######0.00").Replace(",", "."), 10) + " ")
                sw.Write(strFixLeng(CDec(dri.Item("ob_vatProc")).ToString("###0"), 4) + " ")
                ' The CenaDetal column is filled with the net unit price before discount, the same
                ' value as CenaTransBU.
                sw.Write(strFixLeng(CDec(dri.Item("ob_CenaNetto")).ToString("0.00"), 15).Replace(",", ".") + "   " + If(IsDBNull(dri.Item("ob_Termin")), "        ", dt2str(dri.Item("ob_Termin"), Daty2StrEnum.yyMMdd_kropka)) + "    ")
                sw.Write(strFixLeng(dri.Item("ob_NumerSeryjny").ToString.Trim, 15) + " " + strFixLeng(dri.Item("tw_pkwiu").ToString.Trim, 14) + " ")
                sw.Write(strFixLeng(CDec(dri.Item("ob_CenaBrutto")).ToString("0.00"), 15).Replace(",", ".") + " ")
                sw.Write(strFixLeng(CDec(dri.Item("ob_CenaBruttoPoR")).ToString("0.00"), 15).Replace(",", ".") + " ")
                sw.Write(strFixLeng(CDec(dri.Item("ob_Rabat")).ToString("0.00"), 6).Replace(",", ".") + " " + strFixLeng(dri.Item("tw_PodstKodKresk").ToString.Trim, 16))
                sw.WriteLine()
            Next cp
            ' The footer line closes the specification; the writer is closed before returning so
            ' the file is complete.
            sw.WriteLine(". GET IT 2013        Koniec specyfikacji: --------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------")
            sw.Close()
        Catch ex As Exception
            blad("Błąd zapisu pliku faktury " + dv.Cells("dok_nrPelny").Value.ToString.Trim, ex, Nothing, Nothing)
            If Not sw Is Nothing Then sw.Close()
            pozwiaz.Dispose()
            zapisz_plik = False
            Exit Function
        End Try
        pozwiaz.Dispose()
        zapisz_plik = ok
    End Function

    ''' <summary>
    ''' Formats with two decimals, a dot separator and at most 11 characters, e.g. 1234.5 gives
    ''' "1234.50".
    ''' </summary>
    Private Function nformat(ByVal n As Double) As String
        nformat = Strings.Left(n.ToString("0.00").Replace(",", "."), 11)
    End Function


    Private Sub tipshow(ByVal obj As Control, ByVal tekst As String)
        TipShowUni(obj, ToolTip1, tekst, True)
    End Sub

    Private Sub ZakończToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ZakończToolStripMenuItem.Click
        Me.Close()
    End Sub

    Private Sub OProgramieToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OProgramieToolStripMenuItem.Click
        Dim fabout As New fm_about
        fabout.init(False)
        fabout.Dispose()
    End Sub

    ''' <summary>
    ''' Startup runs in strict order: license, database choice, connection, user login, tax number
    ''' check, then init_form. Any failed step ends the program with End, so init_form never runs
    ''' without a working connection and a user.
    ''' </summary>
    Private Sub Form1_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Shown
        Dim fbaza As New fm_konfiguracja_bazy
        Dim login As GT_Login

        If Not ReadLicense("") Then End

        Me.Activate()
        Me.Refresh()
        Application.DoEvents()

        If Not fbaza.Init(Me, fm_konfiguracja_bazy.RodzajUzyciaEnum.Serwis, reg_proj, Reg_Proj_XML, fm_konfiguracja_bazy.RodzajBazLoginEnum.WymagajLoginu, "", "", "", False, fm_konfiguracja_bazy.ZapiszWybranaBazeEnum.NieZapisujWybranejBazy) Then End
        ' When started through the host's COM layer, the user identity comes from fbaza; otherwise
        ' the dialog is shown and GTUserId -1 forces the login step below.
        If fbaza.com_dll Then
            comrun = True
            Myconn.GTUserId = fbaza.com_GTUserID
            Myconn.GTUserNazwiskoImie = fbaza.com_GTUserNazwiskoImie
            Myconn.GTUserHaslo = fbaza.com_GTUserPasswd
        Else
            fbaza.ShowDialog(Me)
            Myconn.GTUserId = -1
        End If
        If Not fbaza.fmResult Then End

        Myconn.GTNazwaPodmiotu = fbaza.SQLWybranyPodmiot
        Myconn.GTPodmiotIdx = fbaza.SQLIntWybranyPodmiot
        Myconn.SqlBaza = fbaza.SQLWybranaBaza
        Myconn.SqlLogin = fbaza.SQLServerLogin.Trim
        Myconn.SqlHaslo = fbaza.SQLServerHaslo
        Myconn.WinAuth = fbaza.SQLServerWinAuth
        Myconn.SqlSrv = fbaza.SQLServerNazwa.Trim
        fbaza.Dispose()
        ' UstawSQL must succeed before any SqlConn use; the login dialog and all later queries
        ' depend on it.
        If Not UstawSQL(Myconn, reg_proj, Me) Then End

        If Myconn.GTUserId = -1 Then
            login = New GT_Login
            If login.Init(Myconn.SqlConn, Reg_Proj_XML, False, -1, "") Then
                login.ShowDialog(Me)
                ' A negative fmResult means the login was cancelled or failed, and the program
                ' ends.
                If login.fmResult >= 0 Then
                    Myconn.GTUserNazwiskoImie = login.GTNazwiskoImie
                    Myconn.GTUserId = login.GTUserId
                    Myconn.GTUserHaslo = login.GTHaslo
                    Myconn.GTMagazynId = login.GTMagazynId
                    Myconn.GTKasaId = login.GTKasaId
                Else
                    End
                End If
            Else
                End
            End If
        End If

        ' The full version runs only against the company whose tax number matches oknip.
        If Not demo Then
            If Not SprawdzNip(Myconn.SqlConn, oknip) Then
                blad("Nieuprawniony podmiot uruchomił program", Nothing, Nothing, Nothing)
                End
            End If
        End If

        init_form()
        If demo Then
            blad("Uruchomiono wersję DEMO programu. Program bez ograniczeń umożliwia przenoszenie dokumentów dla podmiotu DEMO o numerze NIP 111-11-11-111 lub dla dowolnego podmiotu do daty: " + dt2str(DemoData, Daty2StrEnum.Dt2StrPolska), Nothing, Nothing, Nothing)
            lb_demo.Visible = True
            ' Checked after init_form, so a demo database is unrestricted for exports while the
            ' demo label stays visible.
            If SprawdzNip(Myconn.SqlConn, "111-11-11-111") Then demo = False
        End If

    End Sub

    Private Sub KonfiguracjaToolStripMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles KonfiguracjaToolStripMenuItem.Click
        Dim fkonf As New fm_konfiguracja
        fkonf.ShowDialog(Me)
        fkonf.Close()
        fkonf.Dispose()
    End Sub
End Class
