Imports System.Reflection

''' <summary>
''' The sample database (podmiot_test) through the SQL Server stand-in, and the answering of the
''' message boxes that the code shows.
''' </summary>
Public Module Pomocnicy
    Public Const Serwer As String = "127.0.0.1"
    Public Const Baza As String = "podmiot_test"

    ''' <summary>The connection as Form1_Shown makes it after the database dialog.</summary>
    Public Function Polacz(Optional ByVal haslo As String = "Haslo_123") As StructBazaSQL_NonCOM
        Dim conn As New StructBazaSQL_NonCOM
        conn.SqlSrv = Serwer
        conn.SqlBaza = Baza
        conn.SqlLogin = "sa"
        conn.SqlHaslo = haslo
        Assert.True(UstawSQL(conn, Form1.reg_proj, Nothing))
        Return conn
    End Function

    ''' <summary>The database as it was before the program's first configuration.</summary>
    Public Sub UsunKonfiguracje(ByVal conn As SqlClient.SqlConnection)
        Assert.True(sql_Exec(conn, True, New String() {"DROP TABLE IF EXISTS dbo.ralsaza_konfiguracja", "DELETE FROM dbo.ins_ident WHERE ido_nazwa='ralsaza_konfiguracja'"}, "", Nothing, 0))
    End Sub

    ''' <summary>A click on a button of a form that is not shown (PerformClick needs it shown).</summary>
    Public Sub Kliknij(ByVal przycisk As Button)
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(przycisk, New Object() {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Runs akcja; each message box that it opens is answered with odpowiedz. Returns their texts.
    ''' </summary>
    Public Function Komunikaty(ByVal akcja As Action, Optional ByVal odpowiedz As DialogResult = DialogResult.OK) As List(Of String)
        Dim teksty As New List(Of String)
        Dim zegar As New Timer With {.Interval = 100}
        AddHandler zegar.Tick,
            Sub()
                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                    Dim pole As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    If pole IsNot Nothing Then
                        teksty.Add(pole.GetValue(f).ToString())
                        f.DialogResult = odpowiedz
                    End If
                Next
            End Sub
        zegar.Start()
        Try
            akcja()
        Finally
            zegar.Dispose()
        End Try
        Return teksty
    End Function
End Module
