<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_konfiguracja_bazy
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.tx_serwer = New System.Windows.Forms.TextBox()
        Me.ch_winauth = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.tx_login = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.tx_haslo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.tx_baza = New System.Windows.Forms.TextBox()
        Me.bt_ok = New System.Windows.Forms.Button()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(20, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "Serwer SQL:"
        '
        'tx_serwer
        '
        Me.tx_serwer.Location = New System.Drawing.Point(140, 20)
        Me.tx_serwer.Name = "tx_serwer"
        Me.tx_serwer.Size = New System.Drawing.Size(220, 20)
        Me.tx_serwer.TabIndex = 1
        '
        'ch_winauth
        '
        Me.ch_winauth.AutoSize = True
        Me.ch_winauth.Location = New System.Drawing.Point(140, 48)
        Me.ch_winauth.Name = "ch_winauth"
        Me.ch_winauth.TabIndex = 2
        Me.ch_winauth.Text = "Autentykacja Windows"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(20, 77)
        Me.Label2.Name = "Label2"
        Me.Label2.Text = "Login SQL:"
        '
        'tx_login
        '
        Me.tx_login.Location = New System.Drawing.Point(140, 74)
        Me.tx_login.Name = "tx_login"
        Me.tx_login.Size = New System.Drawing.Size(220, 20)
        Me.tx_login.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(20, 103)
        Me.Label3.Name = "Label3"
        Me.Label3.Text = "Hasło SQL:"
        '
        'tx_haslo
        '
        Me.tx_haslo.Location = New System.Drawing.Point(140, 100)
        Me.tx_haslo.Name = "tx_haslo"
        Me.tx_haslo.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.tx_haslo.Size = New System.Drawing.Size(220, 20)
        Me.tx_haslo.TabIndex = 4
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(20, 129)
        Me.Label4.Name = "Label4"
        Me.Label4.Text = "Baza danych (podmiot):"
        '
        'tx_baza
        '
        Me.tx_baza.Location = New System.Drawing.Point(140, 126)
        Me.tx_baza.Name = "tx_baza"
        Me.tx_baza.Size = New System.Drawing.Size(220, 20)
        Me.tx_baza.TabIndex = 5
        '
        'bt_ok
        '
        Me.bt_ok.Location = New System.Drawing.Point(140, 162)
        Me.bt_ok.Name = "bt_ok"
        Me.bt_ok.Size = New System.Drawing.Size(102, 30)
        Me.bt_ok.TabIndex = 6
        Me.bt_ok.Text = "&OK"
        Me.bt_ok.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_anuluj.Location = New System.Drawing.Point(258, 162)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(102, 30)
        Me.bt_anuluj.TabIndex = 7
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'fm_konfiguracja_bazy
        '
        Me.AcceptButton = Me.bt_ok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_anuluj
        Me.ClientSize = New System.Drawing.Size(384, 210)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.tx_serwer)
        Me.Controls.Add(Me.ch_winauth)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.tx_login)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.tx_haslo)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.tx_baza)
        Me.Controls.Add(Me.bt_ok)
        Me.Controls.Add(Me.bt_anuluj)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fm_konfiguracja_bazy"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wybór bazy danych"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents tx_serwer As System.Windows.Forms.TextBox
    Friend WithEvents ch_winauth As System.Windows.Forms.CheckBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tx_login As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents tx_haslo As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents tx_baza As System.Windows.Forms.TextBox
    Friend WithEvents bt_ok As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
End Class
