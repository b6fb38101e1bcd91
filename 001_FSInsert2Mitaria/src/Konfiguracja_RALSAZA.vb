' Loads and saves one configuration row of ralsaza_konfiguracja, found by program id and set
' number. The constructor queries for that row and, if it exists, copies its columns into the
' properties through rewrite_values. If the query itself fails, init_dt tries to create the table,
' its primary key and an ins_ident entry, and the object starts with no row. WriteConfig then
' inserts a key-only row on the first save, and updates every column in the same transaction.
' PMyConnection, PrgId, KonfId and RKonfId are set by the constructor and read by the other
' methods, so the constructor must succeed before any save can do anything.
Imports System.Data.SqlClient
Imports System.Globalization

''' <summary>
''' One set of settings for one program, keyed by program id and set number. Its fields map one to
''' one onto the columns of ralsaza_konfiguracja. If the class is not initialized, the database is
''' never touched.
''' </summary>
Public Class Konfiguracja_RALSAZA

    ''' <summary>
    ''' Set only in the constructor; while False, WriteConfig returns False before opening a
    ''' transaction.
    ''' </summary>
    Private Pinitialized As Boolean = False
    ''' <summary>
    ''' Kept from the constructor and used by ConfigurationExists, and by WriteConfig when no
    ''' connection is passed; nothing in this class opens or closes it, so it must already be open
    ''' for BeginTransaction to work.
    ''' </summary>
    Private PMyConnection As SqlConnection
    ''' <summary>
    ''' PrgId and KonfId come from the constructor's Byte arguments, so they are 0 to 255 once
    ''' initialized and -1 otherwise; they form the WHERE clause of every lookup and the key columns
    ''' of the insert.
    ''' </summary>
    Private PrgId As Integer = -1
    Private KonfId As Integer = -1

    'id aktualnego wiersza w tabeli
    Private RKonfId As Integer = -1

    'definicja pól konfiguracji
#Region "Properties"

    ''' <summary>
    ''' True until rewrite_values loads a row or WriteConfig commits, so callers can tell built-in
    ''' defaults from stored values.
    ''' </summary>
    Public Property DefaultData As Boolean = True

    'booleans
    Public Property VBool1 As Boolean = False
    Public Property VBool2 As Boolean = False
    Public Property VBool3 As Boolean = False
    Public Property VBool4 As Boolean = False
    Public Property VBool5 As Boolean = False
    Public Property VBool6 As Boolean = False
    Public Property VBool7 As Boolean = False
    Public Property VBool8 As Boolean = False
    Public Property VBool9 As Boolean = False
    Public Property VBool10 As Boolean = False

    'strings
    Public Property VStr1 As String = ""
    ''' <summary>
    ''' On write, VStr1 to VStr7 are trimmed and cut to 255 characters and VStrL8 to VStrL10 to
    ''' 5000, matching the varchar widths created in init_dt; a NULL column loads as Nothing, not as
    ''' an empty string.
    ''' </summary>
    Public Property VStr2 As String = ""
    Public Property VStr3 As String = ""
    Public Property VStr4 As String = ""
    Public Property VStr5 As String = ""
    Public Property VStr6 As String = ""
    Public Property VStr7 As String = ""
    Public Property VStrL8 As String = ""
    Public Property VStrL9 As String = ""
    Public Property VStrL10 As String = ""

    'ints
    Public Property VInt1 As Integer = -65535
    ''' <summary>
    ''' -65535 lives only in memory; a never-loaded value that is saved unchanged is written to the
    ''' column as -65535, while a NULL column loads as 0.
    ''' </summary>
    Public Property VInt2 As Integer = -65535
    Public Property VInt3 As Integer = -65535
    Public Property VInt4 As Integer = -65535
    Public Property VInt5 As Integer = -65535
    Public Property VInt6 As Integer = -65535
    Public Property VInt7 As Integer = -65535
    Public Property VInt8 As Integer = -65535
    Public Property VInt9 As Integer = -65535
    Public Property VInt10 As Integer = -65535

    'moneys
    Public Property VMoney1 As Double = -65535
    ''' <summary>
    ''' Stored in money columns; read back they become Double again through implicit conversion.
    ''' </summary>
    Public Property VMoney2 As Double = -65535
    Public Property VMoney3 As Double = -65535
    Public Property VMoney4 As Double = -65535
    Public Property VMoney5 As Double = -65535

#End Region

    'zapisanie konfiguracji
    Public Overloads Function WriteConfig(Optional ByVal SQLConnection As SqlConnection = Nothing) As Boolean
        ' Receives the new key from tbl_insIdent_max_id; only a value above 0 is taken as success.
        Dim jakie_id As Integer
        ' Snapshot of the row id, put back on failure so that a rolled-back insert does not leave
        ' RKonfId pointing at a row that was never committed, which would make the next call
        ' UPDATE nothing instead of inserting.
        Dim OldRKonfId As Integer
        Dim ConnForm As SqlConnection
        Dim SCmd As String
        Dim MyCommand1 As SqlCommand

        Dim Tmyst1 As SqlTransaction = Nothing
        Dim CStatusOk As Boolean = True
        If Pinitialized = False Then
            Return False
        End If
        ' A passed connection is used for this save only and does not replace the stored one.
        If SQLConnection Is Nothing Then
            ConnForm = Me.PMyConnection
        Else
            ConnForm = SQLConnection
        End If
        'kopia 2007.04.27
        OldRKonfId = RKonfId

        'begin tranzaction
        Try
            ' One transaction covers both the insert and the update, so a failed update never
            ' leaves a row holding only its key columns.
            Tmyst1 = ConnForm.BeginTransaction
        Catch ex As Exception
            blad("Błąd rozpoczęcia transakcji SQL", ex, Nothing, Nothing)
            Return False
        End Try

        ' Example: the constructor found no row, so RKonfId is -1; the generator returns 7, the
        ' row (7, PrgId, KonfId) is inserted and RKonfId becomes 7, so the next call skips this
        ' block and only updates.
        If RKonfId = -1 Then ' -1 jeżeli jest to pierwszy obieg zapisywania, trzeba zrobić insert w tabeli ralsaza_konfiguracja
            '-- generowanie unikalnego ID dla konfiguracji
            jakie_id = tbl_insIdent_max_id(ConnForm, "ralsaza_konfiguracja", 1, Tmyst1)
            ' A zero or negative id means generation failed; CStatusOk turns False, the update is
            ' skipped and the transaction is rolled back below.
            If jakie_id > 0 Then ' id generowane pomyślnie
                'blokada dla ewentualnego insertu przy 'updatowaniu'
                '------------------------------------------------------
                If sql_Exec(ConnForm, True, "INSERT INTO ralsaza_konfiguracja (konf_id, konf_prgId, konf_konfId) VALUES (" & jakie_id.ToString & _
                "," & PrgId.ToString & "," & KonfId.ToString & ")", "Błąd dodania konfiguracji programu", Tmyst1, Nothing) Then
                    RKonfId = jakie_id        'przypisanie nowego Id
                Else
                    CStatusOk = False
                End If
                '------------------------------------------------------
            Else
                CStatusOk = False
            End If
        End If

        ' Runs both for a row loaded by the constructor and for one inserted just above, so every
        ' column is rewritten on each save.
        If CStatusOk Then
            'upadte
            SCmd = "UPDATE dbo.ralsaza_konfiguracja SET konf_int1=" & VInt1.ToString & ", konf_int2=" & _
            VInt2.ToString & ", konf_int3=" & VInt3.ToString & ", konf_int4=" & VInt4.ToString & _
            ", konf_int5=" & VInt5.ToString & ", konf_int6=" & VInt6.ToString & ", konf_int7=" & _
            VInt7.ToString & ", konf_int8=" & VInt8.ToString & ", konf_int9=" & VInt9.ToString & _
            ", konf_int10=" & VInt10.ToString & ", "
            ' Each flag is written as the literal 1 or 0 for its bit column.
            SCmd += " konf_bool1=" + IIf(VBool1, "1", "0") + ", konf_bool2=" + IIf(VBool2, "1", "0") + _
            ", konf_bool3=" + IIf(VBool3, "1", "0") + ", konf_bool4=" + IIf(VBool4, "1", "0") + _
            ", konf_bool5=" + IIf(VBool5, "1", "0") + ", "
            SCmd += " konf_bool6=" + IIf(VBool6, "1", "0") + ", konf_bool7=" + IIf(VBool7, "1", "0") + _
            ", konf_bool8=" + IIf(VBool8, "1", "0") + ", konf_bool9=" + IIf(VBool9, "1", "0") + _
            ", konf_bool10=" + IIf(VBool10, "1", "0") + ", "
            ' Invariant culture keeps the decimal point as a dot, e.g. 12.5 becomes 12.5 rather
            ' than 12,5 under a Polish locale, which SQL would misread as two values.
            SCmd = SCmd & " konf_money1=" & VMoney1.ToString(CultureInfo.InvariantCulture) & ", konf_money2=" & VMoney2.ToString(CultureInfo.InvariantCulture) & _
                ", konf_money3=" & VMoney3.ToString(CultureInfo.InvariantCulture) & ", konf_money4=" & VMoney4.ToString(CultureInfo.InvariantCulture) & _
                ", konf_money5=" & VMoney5.ToString(CultureInfo.InvariantCulture) & ", "
            ' Strings go in as parameters while numbers and ids are concatenated as text; the
            ' WHERE clause matches konf_id and konf_prgId, not konf_konfId.
            SCmd = SCmd & " konf_str1=@vc1, konf_str2=@vc2, konf_str3=@vc3, konf_str4=@vc4, konf_str5=@vc5, konf_str6=@vc6, konf_str7=@vc7, " & _
                "konf_strL8=@vc8, konf_strL9=@vc9, konf_strL10=@vc10 " & _
                "WHERE konf_id=" & RKonfId.ToString & " AND konf_prgId=" & PrgId.ToString

            Try
                MyCommand1 = New SqlCommand()
                'definicja parametrów
                MyCommand1.Parameters.Add("@vc1", SqlDbType.VarChar).Value = Left(VStr1.Trim, 255)
                MyCommand1.Parameters.Add("@vc2", SqlDbType.VarChar).Value = Left(VStr2.Trim, 255)
                MyCommand1.Parameters.Add("@vc3", SqlDbType.VarChar).Value = Left(VStr3.Trim, 255)
                MyCommand1.Parameters.Add("@vc4", SqlDbType.VarChar).Value = Left(VStr4.Trim, 255)
                MyCommand1.Parameters.Add("@vc5", SqlDbType.VarChar).Value = Left(VStr5.Trim, 255)
                MyCommand1.Parameters.Add("@vc6", SqlDbType.VarChar).Value = Left(VStr6.Trim, 255)
                MyCommand1.Parameters.Add("@vc7", SqlDbType.VarChar).Value = Left(VStr7.Trim, 255)
                MyCommand1.Parameters.Add("@vc8", SqlDbType.VarChar).Value = Left(VStrL8.Trim, 5000)
                MyCommand1.Parameters.Add("@vc9", SqlDbType.VarChar).Value = Left(VStrL9.Trim, 5000)
                MyCommand1.Parameters.Add("@vc10", SqlDbType.VarChar).Value = Left(VStrL10.Trim, 5000)
                'end parametry
                MyCommand1.Transaction = Tmyst1
                MyCommand1.Connection = ConnForm
                ' 1800 seconds, i.e. 30 minutes, before the update times out.
                MyCommand1.CommandTimeout = 1800
                MyCommand1.CommandType = System.Data.CommandType.Text

                MyCommand1.CommandText = SCmd
                MyCommand1.ExecuteNonQuery()
                ' Dispose is reached only when the update succeeds.
                MyCommand1.Dispose()

            Catch ex As Exception
                ' blad gets the message and the exception; the failure flag leads to the rollback
                ' below.
                blad("Błąd zapisu konfiguracji SQL", ex, Nothing, Nothing)
                CStatusOk = False
            End Try
        End If

        '-- zakoczcenie lub zakomitowanie transakcji ---------------------
        Try
            ' Only after a commit is DefaultData cleared, since the stored row now matches the
            ' properties.
            If CStatusOk Then
                Tmyst1.Commit()
                DefaultData = False
            Else        'rollback transaction
                ' Restores the id from before the call so the next save repeats the insert step.
                RKonfId = OldRKonfId   'kopia 2007.04.27
                Tmyst1.Rollback()
            End If
        Catch ex As Exception
            ' If commit or rollback throws, the result is False and the id from before the call
            ' is put back, as after a rollback.
            RKonfId = OldRKonfId
            CStatusOk = False
        End Try
        '-- end ----------------------------------------------------------

        Return CStatusOk
    End Function

    'sprawdzanie czy konfiguracja istnieje w systemie
    Public Function ConfigurationExists() As Boolean
        ' Queries the table each time instead of trusting RKonfId, so it sees rows committed by
        ' WriteConfig or by others; it returns False both when no row matches and when the query
        ' fails.
        Dim dt As New DataTable
        ConfigurationExists = False
        If sql_Select(PMyConnection, True, dt, "SELECT *, konf_bool9 as tmp1 FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=" & PrgId.ToString & " and konf_konfId=" & KonfId.ToString, Nothing, Nothing, 1500) Then
            If dt.Rows.Count >= 1 Then
                ConfigurationExists = True
            End If
        End If
    End Function

    'wypełnianie dataset
    Public Sub New(ByVal pmyconn As SqlConnection, ByVal IdParam As Byte, ByVal IdProgram As Byte)
        ' The constructor ends in one of four ways: row found, no row, table created, or nothing
        ' usable.
        Dim dt As New DataTable
        If sql_Select(pmyconn, True, dt, "SELECT *, konf_bool9 as tmp1 FROM dbo.ralsaza_konfiguracja WHERE konf_prgId=" & IdProgram.ToString & " and konf_konfId=" & IdParam.ToString, Nothing, Nothing, 1500) Then
            ' Query worked but found nothing: the object is usable with default properties, and
            ' RKonfId -1 makes the first WriteConfig insert.
            If dt.Rows.Count < 1 Then
                PMyConnection = pmyconn
                Pinitialized = True
                PrgId = IdProgram
                KonfId = IdParam
                RKonfId = -1
            Else
                PrgId = IdProgram
                KonfId = IdParam
                PMyConnection = pmyconn
                Pinitialized = True
                ' If several rows match, rewrite_values reads only the first.
                rewrite_values(dt)

            End If
        ElseIf init_dt(pmyconn) Then
            PMyConnection = pmyconn
            Pinitialized = True
            PrgId = IdProgram
            KonfId = IdParam
            RKonfId = -1
        Else
            ' Both attempts failed, so the object stays uninitialized and WriteConfig will return
            ' False.
            PMyConnection = Nothing
            Pinitialized = False
            PrgId = -1
            KonfId = -1
            RKonfId = -1
        End If

    End Sub
    ''' <summary>
    ''' Copies row 0 into the properties; NULL columns become 0 for ints and moneys, Nothing for
    ''' strings and False for flags, which differ from the property defaults.
    ''' </summary>
    Private Sub rewrite_values(ByVal dt As DataTable)
        If dt.Rows.Count > 0 Then
            DefaultData = False
            ' konf_id is NOT NULL in the created table, so it is read without a DBNull check;
            ' setting it makes WriteConfig update this row instead of inserting.
            RKonfId = dt.Rows(0)("konf_id")

            If Not IsDBNull(dt.Rows(0)("konf_int1")) Then
                ' Each column is converted from Object implicitly; a value that cannot convert to
                ' the property type throws out of the constructor.
                VInt1 = dt.Rows(0)("konf_int1")
            Else
                VInt1 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_int2")) Then
                VInt2 = dt.Rows(0)("konf_int2")
            Else
                VInt2 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_int3")) Then
                VInt3 = dt.Rows(0)("konf_int3")
            Else
                VInt3 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_int4")) Then
                VInt4 = dt.Rows(0)("konf_int4")
            Else
                VInt4 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_int5")) Then
                VInt5 = dt.Rows(0)("konf_int5")
            Else
                VInt5 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_int6")) Then
                VInt6 = dt.Rows(0)("konf_int6")
            Else
                VInt6 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_int7")) Then
                VInt7 = dt.Rows(0)("konf_int7")
            Else
                VInt7 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_int8")) Then
                VInt8 = dt.Rows(0)("konf_int8")
            Else
                VInt8 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_int9")) Then
                VInt9 = dt.Rows(0)("konf_int9")
            Else
                VInt9 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_int10")) Then
                VInt10 = dt.Rows(0)("konf_int10")
            Else
                VInt10 = 0
            End If


            If Not IsDBNull(dt.Rows(0)("konf_str1")) Then
                VStr1 = dt.Rows(0)("konf_str1")
            Else
                VStr1 = Nothing
            End If


            If Not IsDBNull(dt.Rows(0)("konf_str2")) Then
                VStr2 = dt.Rows(0)("konf_str2")
            Else
                VStr2 = Nothing
            End If


            If Not IsDBNull(dt.Rows(0)("konf_str3")) Then
                VStr3 = dt.Rows(0)("konf_str3")
            Else
                VStr3 = Nothing
            End If


            If Not IsDBNull(dt.Rows(0)("konf_str4")) Then
                VStr4 = dt.Rows(0)("konf_str4")
            Else
                VStr4 = Nothing
            End If


            If Not IsDBNull(dt.Rows(0)("konf_str5")) Then
                VStr5 = dt.Rows(0)("konf_str5")
            Else
                VStr5 = Nothing
            End If


            If Not IsDBNull(dt.Rows(0)("konf_str6")) Then
                VStr6 = dt.Rows(0)("konf_str6")
            Else
                VStr6 = Nothing
            End If


            If Not IsDBNull(dt.Rows(0)("konf_str7")) Then
                VStr7 = dt.Rows(0)("konf_str7")
            Else
                VStr7 = Nothing
            End If

            If Not IsDBNull(dt.Rows(0)("konf_strL8")) Then
                VStrL8 = dt.Rows(0)("konf_strL8")
            Else
                VStrL8 = Nothing
            End If


            If Not IsDBNull(dt.Rows(0)("konf_strL9")) Then
                VStrL9 = dt.Rows(0)("konf_strL9")
            Else
                VStrL9 = Nothing
            End If


            If Not IsDBNull(dt.Rows(0)("konf_strL10")) Then
                VStrL10 = dt.Rows(0)("konf_strL10")
            Else
                VStrL10 = Nothing
            End If


            If Not IsDBNull(dt.Rows(0)("konf_bool1")) Then
                VBool1 = dt.Rows(0)("konf_bool1")
            Else
                VBool1 = False
            End If
            If Not IsDBNull(dt.Rows(0)("konf_bool2")) Then
                VBool2 = dt.Rows(0)("konf_bool2")
            Else
                VBool2 = False
            End If
            If Not IsDBNull(dt.Rows(0)("konf_bool3")) Then
                VBool3 = dt.Rows(0)("konf_bool3")
            Else
                VBool3 = False
            End If
            If Not IsDBNull(dt.Rows(0)("konf_bool4")) Then
                VBool4 = dt.Rows(0)("konf_bool4")
            Else
                VBool4 = False
            End If
            If Not IsDBNull(dt.Rows(0)("konf_bool5")) Then
                VBool5 = dt.Rows(0)("konf_bool5")
            Else
                VBool5 = False
            End If
            'bool 6-10
            If Not IsDBNull(dt.Rows(0)("konf_bool6")) Then
                VBool6 = dt.Rows(0)("konf_bool6")
            Else
                VBool6 = False
            End If
            If Not IsDBNull(dt.Rows(0)("konf_bool7")) Then
                VBool7 = dt.Rows(0)("konf_bool7")
            Else
                VBool7 = False
            End If
            If Not IsDBNull(dt.Rows(0)("konf_bool8")) Then
                VBool8 = dt.Rows(0)("konf_bool8")
            Else
                VBool8 = False
            End If
            If Not IsDBNull(dt.Rows(0)("konf_bool9")) Then
                VBool9 = dt.Rows(0)("konf_bool9")
            Else
                VBool9 = False
            End If
            If Not IsDBNull(dt.Rows(0)("konf_bool10")) Then
                VBool10 = dt.Rows(0)("konf_bool10")
            Else
                VBool10 = False
            End If

            If Not IsDBNull(dt.Rows(0)("konf_money1")) Then
                VMoney1 = dt.Rows(0)("konf_money1")
            Else
                VMoney1 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_money2")) Then
                VMoney2 = dt.Rows(0)("konf_money2")
            Else
                VMoney2 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_money3")) Then
                VMoney3 = dt.Rows(0)("konf_money3")
            Else
                VMoney3 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_money4")) Then
                VMoney4 = dt.Rows(0)("konf_money4")
            Else
                VMoney4 = 0
            End If

            If Not IsDBNull(dt.Rows(0)("konf_money5")) Then
                VMoney5 = dt.Rows(0)("konf_money5")
            Else
                VMoney5 = 0
            End If
        End If
    End Sub

    'procedura inicjująca - tworzenie tabeli oraz procedur
    Private Function init_dt(ByVal mycon As SqlConnection) As Boolean
        ' Starts with no elements; ReDim Preserve grows it to two statements, and to three when an
        ' ins_ident entry is needed.
        Dim Statements(-1) As String
        Dim Tmyst As SqlTransaction
        Dim Tmp As Boolean = False
        Dim tmp_dt As New DataTable

        ' Two statements: the table at 0 and the primary key at 1. The table must exist before the
        ' key is added. An existing table is kept; its key is already there, so statement 1 fails
        ' and nothing is changed.
        ReDim Preserve Statements(1)
        'transaction
        Tmyst = mycon.BeginTransaction
        '------------
        Statements(0) = "if not exists (select * from sysobjects where id = object_id('[dbo].[ralsaza_konfiguracja]') and xtype = 'U')" & vbCrLf
        ' The CREATE runs only if no user table of that name exists, via the guard on the line
        ' above.
        Statements(0) += "CREATE TABLE [dbo].[ralsaza_konfiguracja] ("
        Statements(0) += "[konf_id] [int] NOT NULL , "
        Statements(0) += "[konf_prgId] [int] NOT NULL , "
        Statements(0) += "[konf_konfId] [int] NOT NULL , "
        Statements(0) += "[konf_int1] [int] NULL , "
        Statements(0) += "[konf_int2] [int] NULL , "
        Statements(0) += "[konf_int3] [int] NULL , "
        Statements(0) += "[konf_int4] [int] NULL , "
        Statements(0) += "[konf_int5] [int] NULL , "
        Statements(0) += "[konf_int6] [int] NULL , "
        Statements(0) += "[konf_int7] [int] NULL , "
        Statements(0) += "[konf_int8] [int] NULL , "
        Statements(0) += "[konf_int9] [int] NULL , "
        Statements(0) += "[konf_int10] [int] NULL , "

        Statements(0) += "[konf_money1] [money] NULL , "
        Statements(0) += "[konf_money2] [money] NULL , "
        Statements(0) += "[konf_money3] [money] NULL , "
        Statements(0) += "[konf_money4] [money] NULL , "
        Statements(0) += "[konf_money5] [money] NULL , "

        Statements(0) += "[konf_bool1] [bit] NULL , "
        Statements(0) += "[konf_bool2] [bit] NULL , "
        Statements(0) += "[konf_bool3] [bit] NULL , "
        Statements(0) += "[konf_bool4] [bit] NULL , "
        Statements(0) += "[konf_bool5] [bit] NULL , "

        Statements(0) += "[konf_bool6] [bit] NULL , "
        Statements(0) += "[konf_bool7] [bit] NULL , "
        Statements(0) += "[konf_bool8] [bit] NULL , "
        Statements(0) += "[konf_bool9] [bit] NULL , "
        Statements(0) += "[konf_bool10] [bit] NULL , "

        Statements(0) += "[konf_str1] [varchar] (255) NULL , "
        Statements(0) += "[konf_str2] [varchar] (255) NULL , "
        Statements(0) += "[konf_str3] [varchar] (255) NULL , "
        Statements(0) += "[konf_str4] [varchar] (255) NULL , "
        Statements(0) += "[konf_str5] [varchar] (255) NULL , "
        Statements(0) += "[konf_str6] [varchar] (255) NULL , "
        Statements(0) += "[konf_str7] [varchar] (255) NULL , "
        Statements(0) += "[konf_strL8] [varchar] (5000) NULL , "
        Statements(0) += "[konf_strL9] [varchar] (5000) NULL , "
        Statements(0) += "[konf_strL10] [varchar] (5000) NULL "
        Statements(0) += ") ON [PRIMARY]" & vbCrLf

        ' The primary key on konf_id is what makes the id from tbl_insIdent_max_id unique.
        Statements(1) = "ALTER TABLE [dbo].[ralsaza_konfiguracja] ADD" & vbCrLf
        Statements(1) += "CONSTRAINT [PK___gkonf_id] PRIMARY KEY  CLUSTERED ([konf_id])  ON [PRIMARY]" & vbCrLf

        'sprawdzanie czy juz wpis w ident istnieje
        If sql_Select(mycon, True, tmp_dt, "SELECT * FROM [dbo].[ins_ident] WHERE ido_nazwa='ralsaza_konfiguracja'", "Bład sprawdzania ID", Tmyst, 1500) Then
            If tmp_dt.Rows.Count = 0 Then
                ReDim Preserve Statements(2)
                Statements(2) = "INSERT INTO [dbo].[ins_ident] (ido_wartosc, ido_nazwa, ido_minIdValue) VALUES (1, 'ralsaza_konfiguracja', 0)"
            End If
        End If

        ' All statements run in one transaction; if sql_Exec reports any failure the whole batch,
        ' including a just-created table, is rolled back and init_dt returns False.
        Tmp = sql_Exec(mycon, True, Statements, "Błąd tworzenia tabel konfiguracji", Tmyst, Nothing)

        Try
            If Tmp Then
                Tmyst.Commit()
            Else
                Tmyst.Rollback()
            End If
        Catch ex As Exception
            ' A commit or rollback that throws also makes init_dt return False.
            Tmp = False
        End Try
        init_dt = Tmp
    End Function

End Class
