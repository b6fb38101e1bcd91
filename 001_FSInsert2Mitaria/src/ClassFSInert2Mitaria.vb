' Provides a sales-invoice export to the ZestManLib host through IZestawienieWlasne. The host
' reads the name, the description and the Programy value, then calls Wykonaj with its data object.
' Whatever Wykonaj's body throws is reported under a COM-file error label.
Imports ZestManLib

Public Class ClassFSInert2Mitaria
    Implements IZestawienieWlasne
    Public ReadOnly Property Nazwa() As String Implements ZestManLib.IZestawienieWlasne.Nazwa
        Get
            Return "Eksport faktur sprzedaży do formatu MITARIA-TXT"
        End Get
    End Property

    Public ReadOnly Property Opis() As String Implements ZestManLib.IZestawienieWlasne.Opis
        Get
            Return "Eksport faktur sprzedaży do formatu Mitaria-TXT. Przykładowa Firma 2012"
        End Get
    End Property
    Public ReadOnly Property Programy() As Integer Implements ZestManLib.IZestawienieWlasne.Programy
        Get
            ' A fixed value returned on every read and never computed.
            Return 15
        End Get
    End Property

    Public Sub Wykonaj(ByVal pZestawienieComDane As ZestManLib.IZestawienieComDane) Implements ZestManLib.IZestawienieWlasne.Wykonaj
        Try
        Catch ex As Exception
            ' Errors go to Wspolne_RALSAZA.blad rather than out of Wykonaj.
            Wspolne_RALSAZA.blad("Błąd w pliku COM", ex, Nothing, Nothing)
        End Try
    End Sub
End Class
