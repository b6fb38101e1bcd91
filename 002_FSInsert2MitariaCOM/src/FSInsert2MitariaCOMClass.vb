' Connects to the database through GT_COM and packs the store ID, user and SQL connection details
' into one hex-encoded argument. It then launches FSInsert2Mitaria.exe from the folder this DLL is
' registered in. GTStruct is shared state, refilled at the start of each Wykonaj call. Each
' failure goes through Wspolne_RALSAZA.blad and ends the call without launching anything.
Imports ADODB
Imports System.Data.SqlClient
Imports System.IO

Public Class FSInsert2MitariaCOMClass
    Implements ZestManLib.IZestawienieWlasne

    Public Shared GTStruct As GT_COM.StructBazaSQL

    Public ReadOnly Property Nazwa() As String Implements ZestManLib.IZestawienieWlasne.Nazwa
        Get
            Nazwa = "Eksport FS w formacie MITARIA-TXT"
        End Get
    End Property

    Public ReadOnly Property Opis() As String Implements ZestManLib.IZestawienieWlasne.Opis
        Get
            Opis = "Program umożliwia eksport faktur sprzedaży do formatu MITARIA TXT. Przykładowa Firma Jan Kowalski http://www.przyklad.example"
        End Get
    End Property

    Public ReadOnly Property Programy() As Integer Implements ZestManLib.IZestawienieWlasne.Programy
        Get
            Programy = 15
        End Get
    End Property


    Public Sub Wykonaj(ByVal pZestawienieComDane As ZestManLib.IZestawienieComDane) Implements ZestManLib.IZestawienieWlasne.Wykonaj
        Try

            'SPrawdzenie/połaczenie z bazą danych 
            GTStruct = GT_COM.GTConnection(pZestawienieComDane)

            ' Stop here because every parameter below is read from GTStruct.
            If Not GTStruct.InitOK Then
                Wspolne_RALSAZA.blad("Bład uruchomienia połączenia z bazą Insert GT", Nothing, Nothing, Nothing)
                Exit Sub
            End If

            ' The array has ten slots, but only indices 0 to 8 are filled and joined.
            Dim ListaParametrow(9) As String
            ListaParametrow(0) = pZestawienieComDane.MagazynId.ToString
            ListaParametrow(1) = GTStruct.GTUserId.ToString
            ListaParametrow(2) = GTStruct.GTUserNazwiskoImie
            ListaParametrow(3) = GTStruct.GTUserHaslo
            ListaParametrow(4) = IIf(GTStruct.WinAuth, "1", "0")
            ListaParametrow(5) = GTStruct.SqlBaza
            ListaParametrow(6) = GTStruct.SqlSrv
            ListaParametrow(7) = GTStruct.SqlLogin
            ListaParametrow(8) = Wspolne_RALSAZA.PassCode(GTStruct.SqlHaslo)

            Dim ParamStr As String = ""
            ' Each value gets a Chr(254) after it, so the nine values leave a trailing separator.
            ' A value that itself contains that character would make the fields ambiguous to
            ' split.
            For Licznik As Short = 0 To 8
                ParamStr = ParamStr & ListaParametrow(Licznik) & Chr(254)
            Next
            ParamStr = Wspolne_RALSAZA.Str2Hex(ParamStr)


            Dim ExeFileName As String = "FSInsert2Mitaria.exe"
            Dim DllFilename As String = GT_COM.DllFileName("FSInsert2MitariaCOM.FSInsert2MitariaCOMClass")


            ' Keeps only the folder of the DLL path and swaps in the exe name, so the exe must sit
            ' beside the DLL.
            DllFilename = Path.Combine(Path.GetDirectoryName(DllFilename), ExeFileName)

            For Each p As Process In Process.GetProcesses
                ' Case-insensitive match on the name without extension; any such process on the
                ' machine blocks a new launch.
                If p.ProcessName.Trim.ToUpper = "FSInsert2Mitaria".ToUpper Then
                    Wspolne_RALSAZA.blad("Jest już uruchomiony program na tym stanowisku", Nothing, Nothing, Nothing)
                    Exit Sub
                End If
            Next


            If File.Exists(DllFilename) Then
                ' The quotes keep the whole string as a single command-line argument.
                Process.Start(DllFilename, Chr(34) & ParamStr & "TzG3" & Chr(34)) 'Chr(34) - "
            Else
                Wspolne_RALSAZA.blad("Brak pliku z programem głównym", Nothing, Nothing, Nothing)
            End If


        Catch ex As Exception
            Wspolne_RALSAZA.blad("Błąd w pliku COM", ex, Nothing, Nothing)
        End Try
    End Sub


End Class
