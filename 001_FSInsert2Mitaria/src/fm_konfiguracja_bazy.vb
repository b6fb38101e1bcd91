''' <summary>
''' Chooses the SQL Server, the login and the database (entity) to work on. Started by the plug-in,
''' the program finds the host's database and operator in its packed argument and shows nothing.
''' The choice is not saved.
''' </summary>
Public Class fm_konfiguracja_bazy

    Public Enum RodzajUzyciaEnum
        Serwis
    End Enum

    Public Enum RodzajBazLoginEnum
        WymagajLoginu
    End Enum

    Public Enum ZapiszWybranaBazeEnum
        NieZapisujWybranejBazy
    End Enum

    Public fmResult As Boolean = False
    Public com_dll As Boolean = False
    Public com_GTUserID As Integer = -1
    Public com_GTUserNazwiskoImie As String = ""
    Public com_GTUserPasswd As String = ""
    Public SQLServerNazwa As String = ""
    Public SQLServerWinAuth As Boolean = False
    Public SQLServerLogin As String = ""
    Public SQLServerHaslo As String = ""
    Public SQLWybranaBaza As String = ""
    Public SQLWybranyPodmiot As String = ""
    Public SQLIntWybranyPodmiot As Integer = -1

    ''' <summary>
    ''' With the plug-in's argument (hex text ending in "TzG3") on the command line its fields are
    ''' taken from it: 1 operator id, 2 operator name, 3 operator password, 4 Windows authentication,
    ''' 5 database, 6 server, 7 SQL login, 8 SQL password (PassCode). Otherwise the dialog starts
    ''' with the given server, login, password and authentication. False ends the program.
    ''' </summary>
    Public Function Init(ByVal owner As Form, ByVal uzycie As RodzajUzyciaEnum, ByVal tytul As String, ByVal reg_xml As String, ByVal login As RodzajBazLoginEnum, ByVal serwer As String, ByVal uzytkownik As String, ByVal haslo As String, ByVal winauth As Boolean, ByVal zapisz As ZapiszWybranaBazeEnum) As Boolean
        Dim pola() As String
        Me.Text = tytul
        tx_serwer.Text = serwer
        tx_login.Text = uzytkownik
        tx_haslo.Text = haslo
        ch_winauth.Checked = winauth
        For Each arg As String In My.Application.CommandLineArgs
            If arg.EndsWith("TzG3") Then
                Try
                    pola = Hex2Str(arg.Substring(0, arg.Length - 4)).Split(Chr(254))
                    com_GTUserID = CInt(pola(1))
                    com_GTUserNazwiskoImie = pola(2)
                    com_GTUserPasswd = pola(3)
                    SQLServerWinAuth = (pola(4) = "1")
                    SQLWybranaBaza = pola(5)
                    SQLServerNazwa = pola(6)
                    SQLServerLogin = pola(7)
                    SQLServerHaslo = PassDecode(pola(8))
                Catch ex As Exception
                    blad("Błędne parametry uruchomienia programu", ex, owner, tytul)
                    Return False
                End Try
                com_dll = True
                fmResult = CzytajPodmiot(owner)
                Return fmResult
            End If
        Next
        Return True
    End Function

    ''' <summary>
    ''' Reads the entity of the chosen database from adr__Ewid (adr_typAdresu=8).
    ''' </summary>
    Private Function CzytajPodmiot(ByVal owner As Form) As Boolean
        Dim baza As New StructBazaSQL_NonCOM
        Dim dt As New DataTable
        Dim ok As Boolean
        baza.SqlSrv = SQLServerNazwa
        baza.SqlBaza = SQLWybranaBaza
        baza.SqlLogin = SQLServerLogin
        baza.SqlHaslo = SQLServerHaslo
        baza.WinAuth = SQLServerWinAuth
        If Not UstawSQL(baza, Me.Text, owner) Then Return False
        ok = sql_Select(baza.SqlConn, True, dt, "SELECT adr_Id, adr_Nazwa FROM dbo.adr__Ewid WHERE adr_typAdresu=8", Nothing, Nothing, 1500) AndAlso dt.Rows.Count = 1
        baza.SqlConn.Close()
        If ok Then
            SQLWybranyPodmiot = dt.Rows(0)("adr_Nazwa").ToString.Trim
            SQLIntWybranyPodmiot = dt.Rows(0)("adr_Id")
        Else
            blad("Baza " + SQLWybranaBaza + " nie jest bazą podmiotu", Nothing, owner, Me.Text)
        End If
        Return ok
    End Function

    Private Sub ch_winauth_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ch_winauth.CheckedChanged
        tx_login.Enabled = Not ch_winauth.Checked
        tx_haslo.Enabled = Not ch_winauth.Checked
    End Sub

    Private Sub bt_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ok.Click
        If tx_serwer.Text.Trim.Length = 0 Or tx_baza.Text.Trim.Length = 0 Or (Not ch_winauth.Checked And tx_login.Text.Trim.Length = 0) Then
            TipShowUni(bt_ok, ToolTip1, "Uzupełnij dane", True)
            Exit Sub
        End If
        SQLServerNazwa = tx_serwer.Text.Trim
        SQLServerWinAuth = ch_winauth.Checked
        SQLServerLogin = tx_login.Text.Trim
        SQLServerHaslo = tx_haslo.Text
        SQLWybranaBaza = tx_baza.Text.Trim
        ' A database that cannot be opened or read ends the program, as Form1_Shown does.
        fmResult = CzytajPodmiot(Me)
        Me.Close()
    End Sub

    Private Sub bt_anuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_anuluj.Click
        Me.Close()
    End Sub
End Class
