Imports Microsoft.Win32
''' <summary>
''' Shared licence and registration values, read and set through the class name without creating a
''' form instance.
''' </summary>
Public Class Form1
    Public Const reg_proj = "Import pozycji towarów do Rewizor GT"
    Public Shared reg_proj_Wersja As String = "1.0 11.11.2011"

    Public Shared Data_Waznosci_Hasla As Date
    Public Shared Liczba_Stanowisk As Integer

    Public Shared oknip As String = "111-11-11-111"
    Public Shared licnazwa As String = "Wersja Demonstracyjna"

    Public Shared demo As Boolean = False
    ''' <summary>
    ''' The string literal becomes a Date by implicit conversion, which depends on the current
    ''' culture's date parsing and needs Option Strict off.
    ''' </summary>
    Public Shared demodata As Date = "2011/09/30"

    Public Shared Licencja_Numer As Integer = 0
    Public Shared WersjaUprawenien As Integer = 100

    Public Shared SerwisInsert As Boolean = False
    Public Shared Login_Serwis As String = ""
    Public Shared Haslo_Serwis As String
    Public Shared Master_Haslo_Serwis As String

    Public Shared ProgramNumer As Byte = 16 'kolejny rejestrowany program
End Class
