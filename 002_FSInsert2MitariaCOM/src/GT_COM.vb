Imports System.Data.SqlClient

''' <summary>
''' The host's side for the plug-in: its SQL Server connection and logged-in operator, and where the
''' plug-in's DLL lies.
''' </summary>
Public Module GT_COM

    Public Structure StructBazaSQL
        Dim InitOK As Boolean
        Dim GTUserId As Integer
        Dim GTUserNazwiskoImie As String
        Dim GTUserHaslo As String
        Dim WinAuth As Boolean
        Dim SqlBaza As String
        Dim SqlSrv As String
        Dim SqlLogin As String
        Dim SqlHaslo As String
    End Structure

    ''' <summary>
    ''' Takes the host's connection and operator, and opens a connection with them to check it:
    ''' InitOK is True only when it opens.
    ''' </summary>
    Public Function GTConnection(ByVal dane As ZestManLib.IZestawienieComDane) As StructBazaSQL
        Dim wynik As New StructBazaSQL
        wynik.GTUserId = dane.UzytkownikId
        wynik.GTUserNazwiskoImie = dane.UzytkownikNazwiskoImie
        wynik.GTUserHaslo = dane.UzytkownikHaslo
        wynik.WinAuth = dane.AutentykacjaWindows
        wynik.SqlBaza = dane.BazaSQL
        wynik.SqlSrv = dane.SerwerSQL
        wynik.SqlLogin = dane.LoginSQL
        wynik.SqlHaslo = dane.HasloSQL
        Try
            Using conn As New SqlConnection(TekstPolaczenia(wynik.SqlSrv, wynik.SqlBaza, wynik.WinAuth, wynik.SqlLogin, wynik.SqlHaslo, Form1.reg_proj))
                conn.Open()
            End Using
            wynik.InitOK = True
        Catch ex As Exception
            wynik.InitOK = False
        End Try
        Return wynik
    End Function

    ''' <summary>
    ''' The file of the loaded assembly that holds the class of that full name (its ProgId).
    ''' </summary>
    Public Function DllFileName(ByVal ProgId As String) As String
        For Each asm As System.Reflection.Assembly In AppDomain.CurrentDomain.GetAssemblies()
            If Not asm.IsDynamic AndAlso asm.GetType(ProgId) IsNot Nothing Then Return asm.Location
        Next
        Return ""
    End Function
End Module
