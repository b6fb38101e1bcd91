Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' Shared helpers of the program and the plug-in (both compile this file): messages, SQL, dates,
''' the licence, the entity check and the start parameters that the plug-in packs for the program.
''' It may use only the Form1 members that both parts' Form1 classes have.
''' </summary>
Public Module Wspolne_RALSAZA

    Public Structure StructBazaSQL_NonCOM
        Dim SqlConn As SqlConnection
        Dim SqlSrv As String
        Dim SqlBaza As String
        Dim SqlLogin As String
        Dim SqlHaslo As String
        Dim WinAuth As Boolean
        Dim GTUserId As Integer
        Dim GTUserNazwiskoImie As String
        Dim GTUserHaslo As String
        Dim GTMagazynId As Integer
        Dim GTKasaId As Integer
        Dim GTNazwaPodmiotu As String
        Dim GTPodmiotIdx As Integer
    End Structure

    Public Enum Daty2StrEnum
        Dt2StrPolska
        Dt2StrSQL
        yyMMdd_kropka
    End Enum

    ''' <summary>
    ''' Numbers of the settings sets kept in ralsaza_konfiguracja (konf_konfId).
    ''' </summary>
    Public Enum SystemRodzajDatEnum As Byte
        Konfiguracja = 1
    End Enum

    ' Key of PassCode: the SQL password is XOR-ed with it before it is packed as hex.
    Private Const PassKlucz As String = "RALSAZA"

    ''' <summary>
    ''' The error message box: the text, then the exception's message when one is given. Without a
    ''' title the program's name is used.
    ''' </summary>
    Public Sub blad(ByVal tekst As String, ByVal ex As Exception, ByVal okno As IWin32Window, ByVal tytul As String)
        If ex IsNot Nothing Then tekst += vbNewLine + ex.Message
        MessageBox.Show(okno, tekst, If(tytul, Form1.reg_proj), MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Shows the text in the tool tip over the middle of the control for a few seconds.
    ''' </summary>
    Public Sub TipShowUni(ByVal obj As Control, ByVal tip As ToolTip, ByVal tekst As String, ByVal balon As Boolean)
        tip.IsBalloon = balon
        tip.Show(tekst, obj, obj.Width \ 2, obj.Height \ 2, 3000)
    End Sub

    ''' <summary>
    ''' Fills dt afresh (old rows and columns dropped) with the result of sql. When ok comes in False
    ''' nothing runs. On an error the message goes through blad, unless komunikat is Nothing.
    ''' </summary>
    Public Function sql_Select(ByVal conn As SqlConnection, ByVal ok As Boolean, ByVal dt As DataTable, ByVal sql As String, ByVal komunikat As String, ByVal tr As SqlTransaction, ByVal timeout As Integer) As Boolean
        If Not ok Then Return False
        Try
            dt.Clear()
            dt.Columns.Clear()
            Using cmd As New SqlCommand(sql, conn, tr)
                cmd.CommandTimeout = timeout
                Using da As New SqlDataAdapter(cmd)
                    da.Fill(dt)
                End Using
            End Using
            Return True
        Catch ex As Exception
            If komunikat IsNot Nothing Then blad(komunikat, ex, Nothing, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Runs one statement, or each statement of an array in order, stopping at the first error.
    ''' Same rules as sql_Select.
    ''' </summary>
    Public Function sql_Exec(ByVal conn As SqlConnection, ByVal ok As Boolean, ByVal sql As Object, ByVal komunikat As String, ByVal tr As SqlTransaction, ByVal timeout As Integer) As Boolean
        If Not ok Then Return False
        Dim polecenia() As String = If(TypeOf sql Is String(), sql, New String() {sql})
        Try
            For Each polecenie As String In polecenia
                Using cmd As New SqlCommand(polecenie, conn, tr)
                    cmd.CommandTimeout = timeout
                    cmd.ExecuteNonQuery()
                End Using
            Next
            Return True
        Catch ex As Exception
            If komunikat IsNot Nothing Then blad(komunikat, ex, Nothing, Nothing)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Reserves ile ids of the table in the ERP's id table ins_ident (ido_wartosc holds the last id
    ''' given) and returns the first of them; 0 when there is no entry or on an error.
    ''' </summary>
    Public Function tbl_insIdent_max_id(ByVal conn As SqlConnection, ByVal tabela As String, ByVal ile As Integer, ByVal tr As SqlTransaction) As Integer
        Try
            Using cmd As New SqlCommand("UPDATE dbo.ins_ident SET ido_wartosc=ido_wartosc+@ile WHERE ido_nazwa=@nazwa", conn, tr)
                cmd.Parameters.Add("@ile", SqlDbType.Int).Value = ile
                cmd.Parameters.Add("@nazwa", SqlDbType.VarChar, 50).Value = tabela
                If cmd.ExecuteNonQuery() <> 1 Then Return 0
                cmd.CommandText = "SELECT ido_wartosc FROM dbo.ins_ident WHERE ido_nazwa=@nazwa"
                Return CInt(cmd.ExecuteScalar()) - ile + 1
            End Using
        Catch ex As Exception
            blad("Błąd nadania identyfikatora w tabeli " + tabela, ex, Nothing, Nothing)
            Return 0
        End Try
    End Function

    ''' <summary>
    ''' Dt2StrPolska: "dd.MM.yyyy"; Dt2StrSQL: a quoted 'yyyyMMdd' literal that SQL Server reads in
    ''' any language; yyMMdd_kropka: "yy.MM.dd", 8 characters.
    ''' </summary>
    Public Function dt2str(ByVal data As Date, ByVal rodzaj As Daty2StrEnum) As String
        Select Case rodzaj
            Case Daty2StrEnum.Dt2StrSQL
                Return "'" + data.ToString("yyyyMMdd", CultureInfo.InvariantCulture) + "'"
            Case Daty2StrEnum.yyMMdd_kropka
                Return data.ToString("yy.MM.dd", CultureInfo.InvariantCulture)
            Case Else
                Return data.ToString("dd.MM.yyyy", CultureInfo.InvariantCulture)
        End Select
    End Function

    ''' <summary>
    ''' No licence can be read or bought here: the program always stays the demo edition.
    ''' </summary>
    Public Function ReadLicense(ByVal plik As String) As Boolean
        Form1.demo = True
        Return True
    End Function

    ''' <summary>
    ''' True when the entity's NIP (adr__Ewid, adr_typAdresu=8) is nip, dashes and spaces aside.
    ''' </summary>
    Public Function SprawdzNip(ByVal conn As SqlConnection, ByVal nip As String) As Boolean
        Dim dt As New DataTable
        If sql_Select(conn, True, dt, "SELECT adr_NIP FROM dbo.adr__Ewid WHERE adr_typAdresu=8", "Błąd odczytu NIP podmiotu", Nothing, 1500) Then
            For Each r As DataRow In dt.Rows
                If r("adr_NIP").ToString.Replace("-", "").Replace(" ", "") = nip.Replace("-", "").Replace(" ", "") Then Return True
            Next
        End If
        Return False
    End Function

    Friend Function TekstPolaczenia(ByVal serwer As String, ByVal baza As String, ByVal winauth As Boolean, ByVal login As String, ByVal haslo As String, ByVal aplikacja As String) As String
        Dim csb As New SqlConnectionStringBuilder
        csb.DataSource = serwer
        csb.InitialCatalog = baza
        csb.IntegratedSecurity = winauth
        If Not winauth Then
            csb.UserID = login
            csb.Password = haslo
        End If
        csb.ApplicationName = aplikacja
        Return csb.ConnectionString
    End Function

    ''' <summary>
    ''' Opens baza.SqlConn on the server and database of the structure, with its SQL login or with
    ''' Windows authentication. On failure the message goes through blad and the result is False.
    ''' </summary>
    Public Function UstawSQL(ByRef baza As StructBazaSQL_NonCOM, ByVal tytul As String, ByVal okno As Form) As Boolean
        Try
            baza.SqlConn = New SqlConnection(TekstPolaczenia(baza.SqlSrv, baza.SqlBaza, baza.WinAuth, baza.SqlLogin, baza.SqlHaslo, tytul))
            baza.SqlConn.Open()
            Return True
        Catch ex As Exception
            blad("Błąd połączenia z bazą " + baza.SqlBaza + " na serwerze " + baza.SqlSrv, ex, okno, tytul)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Every character as four hex digits, so any text passes the command line.
    ''' </summary>
    Public Function Str2Hex(ByVal tekst As String) As String
        Dim wynik As New System.Text.StringBuilder
        For Each znak As Char In tekst
            wynik.Append(AscW(znak).ToString("X4"))
        Next
        Return wynik.ToString
    End Function

    Public Function Hex2Str(ByVal hex As String) As String
        Dim wynik As New System.Text.StringBuilder
        For i As Integer = 0 To hex.Length - 4 Step 4
            wynik.Append(ChrW(Convert.ToInt32(hex.Substring(i, 4), 16)))
        Next
        Return wynik.ToString
    End Function

    Private Function XorKlucz(ByVal tekst As String) As String
        Dim znaki() As Char = tekst.ToCharArray
        For i As Integer = 0 To znaki.Length - 1
            znaki(i) = ChrW(AscW(znaki(i)) Xor AscW(PassKlucz(i Mod PassKlucz.Length)))
        Next
        Return New String(znaki)
    End Function

    ''' <summary>
    ''' The SQL password as the plug-in packs it: XOR-ed with the key, then hex, so it never holds
    ''' the Chr(254) separator. PassDecode reverses it.
    ''' </summary>
    Public Function PassCode(ByVal haslo As String) As String
        Return Str2Hex(XorKlucz(haslo))
    End Function

    Public Function PassDecode(ByVal kod As String) As String
        Return XorKlucz(Hex2Str(kod))
    End Function

End Module
