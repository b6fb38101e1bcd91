
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class Form1Tests

    ''' <summary>
    ''' Returns the invoice numbers in the grid named dane in row order, after checking that the
    ''' tick column is visible.
    ''' </summary>
    Private Shared Function Faktury(ByVal f As Form1) As String()
        Dim dane As DataGridView = f.Controls("dane")
        Assert.True(dane.Columns("zaznacz").Visible)
        Return dane.Rows.Cast(Of DataGridViewRow).Select(Function(r) r.Cells("dok_nrPelny").Value.ToString).ToArray
    End Function

    <Fact>
    Public Sub StrFixLeng_CutsAndPadsToTheWidth()
        Dim f As Form1 = FSInsert2Mitaria.My.MyProject.Forms.Form1
        Assert.Equal("ABCD", f.strFixLeng("ABCDEF", 4))
        ' Blanks are trimmed before padding: " AB " becomes "AB  ", four characters.
        Assert.Equal("AB  ", f.strFixLeng(" AB ", 4))
    End Sub

    <Fact>
    Public Sub InitForm_ListsTheMainWarehousesInvoices_AndAnotherRangeOrWarehouseReloads()
        Dim f As Form1 = FSInsert2Mitaria.My.MyProject.Forms.Form1
        f.Myconn = Polacz()
        Assert.True(f.init_form())
        Assert.Equal(New Object() {"HURT - Hurtownia Łódź", "MAG - Magazyn główny"}, f.mgx_combo.Items.Cast(Of Object).ToArray)
        ' MAG, at index 1, is preselected, and its three invoices for the default date range are
        ' listed.
        Assert.Equal(1, f.mgx_combo.SelectedIndex)
        Assert.Equal(New String() {"FS 1/MAG", "FS 2/MAG", "FS 3/MAG"}, Faktury(f))

        ' Changing the dates reloads the grid with no explicit call; after both changes only the
        ' two 2013 invoices remain.
        f.dt1.Value = New Date(2013, 10, 10)
        f.dt2.Value = New Date(2013, 11, 5)
        Assert.Equal(New String() {"FS 7/2013", "FS 9/2013"}, Faktury(f))

        f.dt1.Value = Date.Today.AddDays(-30)
        f.dt2.Value = Date.Today
        ' Selecting HURT reloads the grid with that warehouse's single invoice.
        f.mgx_combo.SelectedIndex = 0
        Assert.Equal(New String() {"FS 1/HURT"}, Faktury(f))
    End Sub

    <Fact>
    Public Sub SprawdzNip_AcceptsTheEntitysNip_DashesAside_AndRefusesAnother()
        Dim conn As StructBazaSQL_NonCOM = Polacz()
        ' Dashes are ignored, so the number is accepted with or without them.
        Assert.True(SprawdzNip(conn.SqlConn, "111-11-11-111"))
        Assert.True(SprawdzNip(conn.SqlConn, "1111111111"))
        Assert.False(SprawdzNip(conn.SqlConn, "222-22-22-222"))
    End Sub

    <Fact>
    Public Sub GTLogin_RefusesAWrongPassword_AndAcceptsTheOperatorsOwn()
        Dim login As New GT_Login
        Assert.True(login.Init(Polacz().SqlConn, Form1.Reg_Proj_XML, False, 2, "tajne"))
        Assert.Equal("Żak Łucja", login.cmb_operator.Text)
        Kliknij(login.bt_ok)
        ' Before any password is typed, a click on OK leaves fmResult at -1.
        Assert.Equal(-1, login.fmResult)

        login.tx_haslo.Text = "hasło"
        Kliknij(login.bt_ok)
        ' The operator's own password gives a non-negative result and fills the operator's id,
        ' name and warehouse.
        Assert.True(login.fmResult >= 0)
        Assert.Equal(2, login.GTUserId)
        Assert.Equal("Żak Łucja", login.GTNazwiskoImie)
        Assert.Equal(2, login.GTMagazynId)
    End Sub
End Class
