' STAND-IN: the ERP host's interface library ZestManLib, which the real host ships and which cannot
' be had here. It holds only the two interfaces that the plug-in and the program use, with the
' members that they call.

''' <summary>
''' A custom report that the host lists (Nazwa, Opis, Programy) and runs (Wykonaj).
''' </summary>
Public Interface IZestawienieWlasne
    ReadOnly Property Nazwa() As String
    ReadOnly Property Opis() As String
    ReadOnly Property Programy() As Integer
    Sub Wykonaj(ByVal pZestawienieComDane As IZestawienieComDane)
End Interface

''' <summary>
''' What the host hands to a custom report: its warehouse, its SQL Server connection and its
''' logged-in operator.
''' </summary>
Public Interface IZestawienieComDane
    ReadOnly Property MagazynId() As Integer
    ReadOnly Property SerwerSQL() As String
    ReadOnly Property BazaSQL() As String
    ReadOnly Property LoginSQL() As String
    ReadOnly Property HasloSQL() As String
    ReadOnly Property AutentykacjaWindows() As Boolean
    ReadOnly Property UzytkownikId() As Integer
    ReadOnly Property UzytkownikNazwiskoImie() As String
    ReadOnly Property UzytkownikHaslo() As String
End Interface
