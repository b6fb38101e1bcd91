''' <summary>
''' The about box, also the splash screen: program name, version and licence name.
''' </summary>
Public Class fm_about

    Private Sub fm_about_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        lb_nazwa.Text = Form1.reg_proj
        lb_wersja.Text = "Wersja " + Form1.Reg_Proj_Wersja
        lb_licencja.Text = "Licencja: " + Form1.licnazwa
    End Sub

    ''' <summary>
    ''' As a splash screen the box is only shown; otherwise it is a dialog that OK closes.
    ''' </summary>
    Public Sub init(ByVal splash As Boolean)
        If splash Then
            Me.Show()
        Else
            Me.ShowDialog()
        End If
    End Sub

    Private Sub bt_ok_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bt_ok.Click
        Me.Close()
    End Sub
End Class
