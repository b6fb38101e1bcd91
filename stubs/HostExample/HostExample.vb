' STAND-IN: plays the ERP host, which cannot be had here. Like the host with a custom report, it
' loads FSInsert2MitariaCOM.dll, makes the report class by its ProgId, lists it and runs it with
' its own connection, operator and warehouse, taken from the command line:
'   HostExample SERVER DATABASE SQL_LOGIN SQL_PASSWORD OPERATOR_ID "OPERATOR NAME" OPERATOR_PASSWORD WAREHOUSE_ID
' An empty SQL_LOGIN means Windows authentication.
Imports System.IO
Imports System.Reflection

Module HostExample
    Sub Main(ByVal args As String())
        Assembly.LoadFrom(Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), "FSInsert2MitariaCOM.dll"))
        Dim raport As ZestManLib.IZestawienieWlasne = CreateObject("FSInsert2MitariaCOM.FSInsert2MitariaCOMClass")
        Console.WriteLine("Nazwa: " & raport.Nazwa)
        Console.WriteLine("Opis: " & raport.Opis)
        Console.WriteLine("Programy: " & raport.Programy)
        raport.Wykonaj(New DaneHosta(args))
    End Sub
End Module

''' <summary>The host's data that a custom report gets.</summary>
Class DaneHosta
    Implements ZestManLib.IZestawienieComDane
    Private ReadOnly argumenty As String()

    Sub New(ByVal args As String())
        argumenty = args
    End Sub

    Public ReadOnly Property SerwerSQL As String Implements ZestManLib.IZestawienieComDane.SerwerSQL
        Get
            Return argumenty(0)
        End Get
    End Property
    Public ReadOnly Property BazaSQL As String Implements ZestManLib.IZestawienieComDane.BazaSQL
        Get
            Return argumenty(1)
        End Get
    End Property
    Public ReadOnly Property LoginSQL As String Implements ZestManLib.IZestawienieComDane.LoginSQL
        Get
            Return argumenty(2)
        End Get
    End Property
    Public ReadOnly Property HasloSQL As String Implements ZestManLib.IZestawienieComDane.HasloSQL
        Get
            Return argumenty(3)
        End Get
    End Property
    Public ReadOnly Property AutentykacjaWindows As Boolean Implements ZestManLib.IZestawienieComDane.AutentykacjaWindows
        Get
            Return argumenty(2).Length = 0
        End Get
    End Property
    Public ReadOnly Property UzytkownikId As Integer Implements ZestManLib.IZestawienieComDane.UzytkownikId
        Get
            Return CInt(argumenty(4))
        End Get
    End Property
    Public ReadOnly Property UzytkownikNazwiskoImie As String Implements ZestManLib.IZestawienieComDane.UzytkownikNazwiskoImie
        Get
            Return argumenty(5)
        End Get
    End Property
    Public ReadOnly Property UzytkownikHaslo As String Implements ZestManLib.IZestawienieComDane.UzytkownikHaslo
        Get
            Return argumenty(6)
        End Get
    End Property
    Public ReadOnly Property MagazynId As Integer Implements ZestManLib.IZestawienieComDane.MagazynId
        Get
            Return CInt(argumenty(7))
        End Get
    End Property
End Class
