<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class fm_about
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
        Me.lb_nazwa = New System.Windows.Forms.Label()
        Me.lb_wersja = New System.Windows.Forms.Label()
        Me.lb_licencja = New System.Windows.Forms.Label()
        Me.bt_ok = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lb_nazwa
        '
        Me.lb_nazwa.AutoSize = True
        Me.lb_nazwa.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_nazwa.Location = New System.Drawing.Point(20, 20)
        Me.lb_nazwa.Name = "lb_nazwa"
        '
        'lb_wersja
        '
        Me.lb_wersja.AutoSize = True
        Me.lb_wersja.Location = New System.Drawing.Point(22, 60)
        Me.lb_wersja.Name = "lb_wersja"
        '
        'lb_licencja
        '
        Me.lb_licencja.AutoSize = True
        Me.lb_licencja.Location = New System.Drawing.Point(22, 85)
        Me.lb_licencja.Name = "lb_licencja"
        '
        'bt_ok
        '
        Me.bt_ok.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.bt_ok.Location = New System.Drawing.Point(298, 118)
        Me.bt_ok.Name = "bt_ok"
        Me.bt_ok.Size = New System.Drawing.Size(90, 28)
        Me.bt_ok.TabIndex = 0
        Me.bt_ok.Text = "&OK"
        Me.bt_ok.UseVisualStyleBackColor = True
        '
        'fm_about
        '
        Me.AcceptButton = Me.bt_ok
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_ok
        Me.ClientSize = New System.Drawing.Size(410, 160)
        Me.Controls.Add(Me.lb_nazwa)
        Me.Controls.Add(Me.lb_wersja)
        Me.Controls.Add(Me.lb_licencja)
        Me.Controls.Add(Me.bt_ok)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "fm_about"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "O programie"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lb_nazwa As System.Windows.Forms.Label
    Friend WithEvents lb_wersja As System.Windows.Forms.Label
    Friend WithEvents lb_licencja As System.Windows.Forms.Label
    Friend WithEvents bt_ok As System.Windows.Forms.Button
End Class
