
''' <summary>
''' Integration tests, run against the sample database, for the configuration store and the SQL
''' login helper. Each configuration test drops the configuration table and its identifier row
''' before it starts and again in Finally, so the first write must create the table and no row is
''' left for other tests. The second test holds a table lock from a separate connection, so building
''' a configuration object fails to read. It then checks that this object, left with default data,
''' will not write over the stored row. The login test expects exactly one message box, carrying the
''' server's login error.
''' </summary>
Public Class BazaTests

    <Fact>
    Public Sub Konfiguracja_FirstWriteCreatesTheTable_AndANewObjectReadsItBack()
        Dim conn As StructBazaSQL_NonCOM = Polacz()
        UsunKonfiguracje(conn.SqlConn)
        Try
            Dim konf As New Konfiguracja_RALSAZA(conn.SqlConn, SystemRodzajDatEnum.Konfiguracja, Form1.ProgramNumer)
            konf.VInt1 = 1
            konf.VInt2 = 0
            konf.VStr1 = "/tmp/eksport Łódź"
            konf.VBool3 = True
            konf.VMoney2 = 12.5
            Assert.True(konf.WriteConfig())

            Dim odczyt As New Konfiguracja_RALSAZA(conn.SqlConn, SystemRodzajDatEnum.Konfiguracja, Form1.ProgramNumer)
            Assert.False(odczyt.DefaultData)
            Assert.Equal(1, odczyt.VInt1)
            Assert.Equal(0, odczyt.VInt2)
            Assert.Equal("/tmp/eksport Łódź", odczyt.VStr1)
            Assert.True(odczyt.VBool3)
            ' VBool1 was never set, so it must come back False rather than picking up another
            ' field's value.
            Assert.False(odczyt.VBool1)
            Assert.Equal(12.5, odczyt.VMoney2)
        Finally
            UsunKonfiguracje(conn.SqlConn)
        End Try
    End Sub

    <Fact>
    Public Sub Konfiguracja_WhenTheFirstReadFailsForAWhile_KeepsTheStoredRow()
        Dim conn As StructBazaSQL_NonCOM = Polacz()
        Dim blokujacy As StructBazaSQL_NonCOM = Polacz()
        UsunKonfiguracje(conn.SqlConn)
        Try
            Dim konf As New Konfiguracja_RALSAZA(conn.SqlConn, SystemRodzajDatEnum.Konfiguracja, Form1.ProgramNumer)
            konf.VInt1 = 3
            Assert.True(konf.WriteConfig())
            ' Another session locks the table for 1.5 s; the read gives up after 1 s (PostgreSQL's
            ' statements, through the stand-in).
            Dim tx As SqlClient.SqlTransaction = blokujacy.SqlConn.BeginTransaction
            ' The lock is taken inside tx, so it holds until the delayed Rollback releases it 1.5
            ' s later.
            Assert.True(sql_Exec(blokujacy.SqlConn, True, "LOCK TABLE dbo.ralsaza_konfiguracja", "", tx, 0))
            ' Reads on conn give up after 1000 ms, so the constructor below fails inside the
            ' lock's 1500 ms window.
            Assert.True(sql_Exec(conn.SqlConn, True, "SET lock_timeout = 1000", "", Nothing, 0))
            Dim zwolnij As Threading.Tasks.Task = Threading.Tasks.Task.Delay(1500).ContinueWith(Sub(t) tx.Rollback())
            Komunikaty(Sub() konf = New Konfiguracja_RALSAZA(conn.SqlConn, SystemRodzajDatEnum.Konfiguracja, Form1.ProgramNumer))
            zwolnij.Wait()
            ' An object whose read failed must refuse to write; otherwise its defaults would
            ' overwrite the stored VInt1 = 3, which the next line reads back.
            Assert.False(konf.WriteConfig())
            Assert.Equal(3, New Konfiguracja_RALSAZA(conn.SqlConn, SystemRodzajDatEnum.Konfiguracja, Form1.ProgramNumer).VInt1)
        Finally
            ' Restores the session's lock timeout setting before the cleanup runs on the same
            ' connection.
            sql_Exec(conn.SqlConn, True, "SET lock_timeout = 0", "", Nothing, 0)
            UsunKonfiguracje(conn.SqlConn)
        End Try
    End Sub

    <Fact>
    Public Sub UstawSQL_WithAWrongPasswordFails()
        ' Built by hand with a wrong password, so the login inside UstawSQL is refused.
        Dim conn As New StructBazaSQL_NonCOM With {.SqlSrv = Serwer, .SqlBaza = Baza, .SqlLogin = "sa", .SqlHaslo = "zle"}
        Dim wynik As Boolean = True
        Dim teksty As List(Of String) = Komunikaty(Sub() wynik = UstawSQL(conn, Form1.reg_proj, Nothing))
        Assert.False(wynik)
        Assert.Contains("Login failed", Assert.Single(teksty))
    End Sub
End Class
