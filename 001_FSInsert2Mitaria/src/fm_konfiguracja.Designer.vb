<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_konfiguracja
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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(fm_konfiguracja))
        Me.bt_zapisz = New System.Windows.Forms.Button()
        Me.bt_anuluj = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmb_polekh = New System.Windows.Forms.ComboBox()
        Me.tx_katalog = New System.Windows.Forms.TextBox()
        Me.bt_katalog = New System.Windows.Forms.Button()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmb_twpole_wlasne = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'bt_zapisz
        '
        Me.bt_zapisz.Location = New System.Drawing.Point(435, 144)
        Me.bt_zapisz.Name = "bt_zapisz"
        Me.bt_zapisz.Size = New System.Drawing.Size(102, 30)
        Me.bt_zapisz.TabIndex = 7
        Me.bt_zapisz.Text = "&Zapisz"
        Me.bt_zapisz.UseVisualStyleBackColor = True
        '
        'bt_anuluj
        '
        Me.bt_anuluj.Location = New System.Drawing.Point(565, 144)
        Me.bt_anuluj.Name = "bt_anuluj"
        Me.bt_anuluj.Size = New System.Drawing.Size(102, 30)
        Me.bt_anuluj.TabIndex = 8
        Me.bt_anuluj.Text = "&Anuluj"
        Me.bt_anuluj.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(23, 38)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(201, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Pole własne z numerem kodu dostawcy: "
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(23, 95)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(139, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Dymyślny katalog eksportu: "
        '
        'cmb_polekh
        '
        Me.cmb_polekh.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_polekh.FormattingEnabled = True
        Me.cmb_polekh.Location = New System.Drawing.Point(240, 38)
        Me.cmb_polekh.Name = "cmb_polekh"
        Me.cmb_polekh.Size = New System.Drawing.Size(333, 21)
        Me.cmb_polekh.TabIndex = 1
        '
        'tx_katalog
        '
        Me.tx_katalog.Location = New System.Drawing.Point(171, 92)
        Me.tx_katalog.Name = "tx_katalog"
        Me.tx_katalog.Size = New System.Drawing.Size(326, 20)
        Me.tx_katalog.TabIndex = 5
        '
        'bt_katalog
        '
        Me.bt_katalog.Location = New System.Drawing.Point(522, 90)
        Me.bt_katalog.Name = "bt_katalog"
        Me.bt_katalog.Size = New System.Drawing.Size(75, 23)
        Me.bt_katalog.TabIndex = 6
        Me.bt_katalog.Text = "&Przeglądaj"
        Me.bt_katalog.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'cmb_twpole_wlasne
        '
        Me.cmb_twpole_wlasne.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_twpole_wlasne.FormattingEnabled = True
        Me.cmb_twpole_wlasne.Location = New System.Drawing.Point(240, 62)
        Me.cmb_twpole_wlasne.Name = "cmb_twpole_wlasne"
        Me.cmb_twpole_wlasne.Size = New System.Drawing.Size(333, 21)
        Me.cmb_twpole_wlasne.TabIndex = 3
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(23, 65)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(211, 13)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Pole własne towaru z kodu leku BLOZ-12: "
        '
        'fm_konfiguracja
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(692, 188)
        Me.Controls.Add(Me.cmb_twpole_wlasne)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.bt_katalog)
        Me.Controls.Add(Me.tx_katalog)
        Me.Controls.Add(Me.cmb_polekh)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.bt_anuluj)
        Me.Controls.Add(Me.bt_zapisz)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fm_konfiguracja"
        Me.Text = "Konfiguracja programu"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents bt_zapisz As System.Windows.Forms.Button
    Friend WithEvents bt_anuluj As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cmb_polekh As System.Windows.Forms.ComboBox
    Friend WithEvents tx_katalog As System.Windows.Forms.TextBox
    Friend WithEvents bt_katalog As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents cmb_twpole_wlasne As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
End Class
