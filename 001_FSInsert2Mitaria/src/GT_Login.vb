Imports System.Data.SqlClient

''' <summary>
''' The ERP operator login: the operators come from pd_Uzytkownik, and only the operator's own
''' password lets the dialog close with fmResult >= 0. Cancel leaves fmResult at -1.
''' </summary>
Public Class GT_Login

    Public fmResult As Integer = -1
    Public GTUserId As Integer = -1
    Public GTNazwiskoImie As String = ""
    Public GTHaslo As String = ""
    Public GTMagazynId As Integer = -1
    Public GTKasaId As Integer = -1
    Private operatorzy As New DataTable

    ''' <summary>
    ''' Loads the active operators; uz_id chooses one of them and haslo fills the password box.
    ''' False when they cannot be read or there are none.
    ''' </summary>
    Public Function Init(ByVal conn As SqlConnection, ByVal reg_xml As String, ByVal zmiana As Boolean, ByVal uz_id As Integer, ByVal haslo As String) As Boolean
        If Not sql_Select(conn, True, operatorzy, "SELECT uz_Id, uz_Nazwisko+' '+uz_Imie as uz_NazwiskoImie, uz_Haslo, uz_MagId, uz_KasaId FROM dbo.pd_Uzytkownik WHERE uz_Status=1 ORDER BY uz_Nazwisko, uz_Imie", "Błąd odczytu listy operatorów", Nothing, 1500) Then Return False
        If operatorzy.Rows.Count = 0 Then
            blad("Brak operatorów w bazie danych", Nothing, Nothing, Nothing)
            Return False
        End If
        cmb_operator.Items.Clear()
        For ii As Integer = 0 To operatorzy.Rows.Count - 1
            cmb_operator.Items.Add(operatorzy.Rows(ii)("uz_NazwiskoImie"))
            If operatorzy.Rows(ii)("uz_Id") = uz_id Then cmb_operator.SelectedIndex = ii
        Next
        tx_haslo.Text = haslo
        Return True
    End Function

    Private Sub bt_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ok.Click
        Dim r As DataRow
        If cmb_operator.SelectedIndex < 0 Then
            TipShowUni(cmb_operator, ToolTip1, "Wybierz operatora", True)
            Exit Sub
        End If
        r = operatorzy.Rows(cmb_operator.SelectedIndex)
        If r("uz_Haslo").ToString <> tx_haslo.Text Then
            TipShowUni(tx_haslo, ToolTip1, "Błędne hasło", True)
            tx_haslo.SelectAll()
            Exit Sub
        End If
        GTUserId = r("uz_Id")
        GTNazwiskoImie = r("uz_NazwiskoImie").ToString
        GTHaslo = tx_haslo.Text
        GTMagazynId = r("uz_MagId")
        GTKasaId = r("uz_KasaId")
        fmResult = cmb_operator.SelectedIndex
        Me.Close()
    End Sub

    Private Sub bt_anuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_anuluj.Click
        Me.Close()
    End Sub
End Class
