''' <summary>
''' Configuration dialog that keeps the export folder and the chosen custom fields in Form1's shared
''' state and in Form1.konf. On Shown, it fills both combos from Form1.KhPolaWlasne and
''' Form1.TwPolaWlasne and preselects the stored indices VInt1 and VInt2; VStr1 fills the folder
''' box. Saving needs a selection in both combos and a non-blank folder, or a tooltip shows instead.
''' Contractor index 0 maps to kh_Pole1, while product index 2 maps to tw_Pole2, and product index 0
''' gives "__!__". The settings are then written by WriteConfig and the dialog closes. The folder
''' browser opens at the typed folder only if it exists.
''' </summary>
Public Class fm_konfiguracja

    Private Sub bt_anuluj_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_anuluj.Click
        Me.Close()
    End Sub

    Private Sub bt_zapisz_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_zapisz.Click
        If cmb_twpole_wlasne.SelectedIndex = -1 Or cmb_polekh.SelectedIndex = -1 Or tx_katalog.Text.Trim.Length = 0 Then
            TipShowUni(bt_zapisz, ToolTip1, "Uzupełnij dane", True)
            Exit Sub
        End If
        Form1.KhPoleWybr = "kh_Pole" + (cmb_polekh.SelectedIndex + 1).ToString
        If cmb_twpole_wlasne.SelectedIndex > 0 Then
            Form1.TwPoleWybr = "tw_Pole" + cmb_twpole_wlasne.SelectedIndex.ToString
        Else
            Form1.TwPoleWybr = "__!__"
        End If
        Form1.konf.VStr1 = tx_katalog.Text.Trim
        Form1.konf.VInt1 = cmb_polekh.SelectedIndex
        Form1.konf.VInt2 = cmb_twpole_wlasne.SelectedIndex
        Form1.konf.WriteConfig(Nothing)
        Me.Close()
    End Sub

    Private Sub bt_katalog_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_katalog.Click
        Dim zapisz_faktura As New FolderBrowserDialog()
        zapisz_faktura.ShowNewFolderButton = True
        zapisz_faktura.Description = "Wybierz folder do ekrsportu plików"

        Try
            zapisz_faktura.RootFolder = Environment.SpecialFolder.MyComputer
            If Not String.IsNullOrEmpty(tx_katalog.Text.Trim) Then
                If System.IO.Directory.Exists(tx_katalog.Text.Trim) Then zapisz_faktura.SelectedPath = tx_katalog.Text.Trim
            End If
        Catch ex As Exception
            zapisz_faktura.RootFolder = Environment.SpecialFolder.MyComputer
        End Try

        If zapisz_faktura.ShowDialog() = DialogResult.OK And zapisz_faktura.SelectedPath.Length > 0 Then
            tx_katalog.Text = zapisz_faktura.SelectedPath
        End If
        zapisz_faktura.Dispose()
    End Sub

    ''' <summary>
    ''' Both lists are rebuilt from Form1 each time the dialog is shown.
    ''' </summary>
    Private Sub fm_konfiguracja_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim i As Integer
        Dim poz As Integer = -1
        cmb_polekh.Items.Clear()
        For i = 0 To Form1.KhPolaWlasne.Length - 1
            cmb_polekh.Items.Add(Form1.KhPolaWlasne(i))
            If Form1.konf.VInt1 = i Then poz = i
        Next
        cmb_polekh.SelectedIndex = poz
        tx_katalog.Text = Form1.konf.VStr1

        cmb_twpole_wlasne.Items.Clear()
        poz = -1
        For i = 0 To Form1.TwPolaWlasne.Length - 1
            cmb_twpole_wlasne.Items.Add(Form1.TwPolaWlasne(i))
            If Form1.konf.VInt2 = i Then poz = i
        Next
        cmb_twpole_wlasne.SelectedIndex = poz
    End Sub
End Class
