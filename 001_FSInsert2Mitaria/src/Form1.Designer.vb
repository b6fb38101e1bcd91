<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.dane = New System.Windows.Forms.DataGridView
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.dt2 = New System.Windows.Forms.DateTimePicker
        Me.dt1 = New System.Windows.Forms.DateTimePicker
        Me.Odswiez = New System.Windows.Forms.LinkLabel
        Me.Label1 = New System.Windows.Forms.Label
        Me.mgx_combo = New System.Windows.Forms.ComboBox
        Me.bt_generuj = New System.Windows.Forms.Button
        Me.bt_zamknij = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.tx_folder = New System.Windows.Forms.TextBox
        Me.bt_dir = New System.Windows.Forms.Button
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.PlikToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.KonfiguracjaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.ZakończToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PomocToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.OProgramieToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.lb_demo = New System.Windows.Forms.Label
        CType(Me.dane, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'dane
        '
        Me.dane.AllowUserToAddRows = False
        Me.dane.AllowUserToDeleteRows = False
        Me.dane.AllowUserToResizeColumns = False
        Me.dane.AllowUserToResizeRows = False
        Me.dane.BackgroundColor = System.Drawing.SystemColors.ControlLight
        Me.dane.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dane.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.dane.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.dane.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.dane.GridColor = System.Drawing.SystemColors.ControlLight
        Me.dane.Location = New System.Drawing.Point(24, 87)
        Me.dane.MultiSelect = False
        Me.dane.Name = "dane"
        Me.dane.RowHeadersVisible = False
        Me.dane.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.dane.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        Me.dane.ShowCellErrors = False
        Me.dane.ShowEditingIcon = False
        Me.dane.ShowRowErrors = False
        Me.dane.Size = New System.Drawing.Size(943, 442)
        Me.dane.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label15.Location = New System.Drawing.Point(232, 41)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(61, 15)
        Me.Label15.TabIndex = 3
        Me.Label15.Text = "Data do:"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label13.Location = New System.Drawing.Point(37, 41)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(61, 15)
        Me.Label13.TabIndex = 1
        Me.Label13.Text = "Data od:"
        '
        'dt2
        '
        Me.dt2.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dt2.Location = New System.Drawing.Point(307, 41)
        Me.dt2.Name = "dt2"
        Me.dt2.Size = New System.Drawing.Size(81, 20)
        Me.dt2.TabIndex = 4
        '
        'dt1
        '
        Me.dt1.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dt1.Location = New System.Drawing.Point(112, 41)
        Me.dt1.Name = "dt1"
        Me.dt1.Size = New System.Drawing.Size(83, 20)
        Me.dt1.TabIndex = 2
        '
        'Odswiez
        '
        Me.Odswiez.AutoSize = True
        Me.Odswiez.Location = New System.Drawing.Point(869, 43)
        Me.Odswiez.Name = "Odswiez"
        Me.Odswiez.Size = New System.Drawing.Size(98, 13)
        Me.Odswiez.TabIndex = 7
        Me.Odswiez.TabStop = True
        Me.Odswiez.Text = "Odśwież listę faktur"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.Label1.Location = New System.Drawing.Point(442, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(68, 15)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Magazyn:"
        '
        'mgx_combo
        '
        Me.mgx_combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.mgx_combo.FormattingEnabled = True
        Me.mgx_combo.Location = New System.Drawing.Point(527, 41)
        Me.mgx_combo.Name = "mgx_combo"
        Me.mgx_combo.Size = New System.Drawing.Size(291, 21)
        Me.mgx_combo.TabIndex = 6
        '
        'bt_generuj
        '
        Me.bt_generuj.Location = New System.Drawing.Point(723, 563)
        Me.bt_generuj.Name = "bt_generuj"
        Me.bt_generuj.Size = New System.Drawing.Size(95, 29)
        Me.bt_generuj.TabIndex = 11
        Me.bt_generuj.Text = "&Generuj"
        Me.bt_generuj.UseVisualStyleBackColor = True
        '
        'bt_zamknij
        '
        Me.bt_zamknij.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.bt_zamknij.Location = New System.Drawing.Point(872, 562)
        Me.bt_zamknij.Name = "bt_zamknij"
        Me.bt_zamknij.Size = New System.Drawing.Size(95, 29)
        Me.bt_zamknij.TabIndex = 12
        Me.bt_zamknij.Text = "&Zakończ"
        Me.bt_zamknij.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(21, 542)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(101, 13)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "Folder do eksportu: "
        '
        'tx_folder
        '
        Me.tx_folder.Location = New System.Drawing.Point(128, 540)
        Me.tx_folder.Name = "tx_folder"
        Me.tx_folder.Size = New System.Drawing.Size(267, 20)
        Me.tx_folder.TabIndex = 9
        '
        'bt_dir
        '
        Me.bt_dir.Location = New System.Drawing.Point(414, 538)
        Me.bt_dir.Name = "bt_dir"
        Me.bt_dir.Size = New System.Drawing.Size(75, 23)
        Me.bt_dir.TabIndex = 10
        Me.bt_dir.Text = "&Przeglądaj"
        Me.bt_dir.UseVisualStyleBackColor = True
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.PlikToolStripMenuItem, Me.PomocToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(990, 24)
        Me.MenuStrip1.TabIndex = 13
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'PlikToolStripMenuItem
        '
        Me.PlikToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.KonfiguracjaToolStripMenuItem, Me.ToolStripSeparator1, Me.ZakończToolStripMenuItem})
        Me.PlikToolStripMenuItem.Name = "PlikToolStripMenuItem"
        Me.PlikToolStripMenuItem.Size = New System.Drawing.Size(38, 20)
        Me.PlikToolStripMenuItem.Text = "&Plik"
        '
        'KonfiguracjaToolStripMenuItem
        '
        Me.KonfiguracjaToolStripMenuItem.Name = "KonfiguracjaToolStripMenuItem"
        Me.KonfiguracjaToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.KonfiguracjaToolStripMenuItem.Text = "&Konfiguracja"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(138, 6)
        '
        'ZakończToolStripMenuItem
        '
        Me.ZakończToolStripMenuItem.Name = "ZakończToolStripMenuItem"
        Me.ZakończToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.ZakończToolStripMenuItem.Text = "&Zakończ"
        '
        'PomocToolStripMenuItem
        '
        Me.PomocToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OProgramieToolStripMenuItem})
        Me.PomocToolStripMenuItem.Name = "PomocToolStripMenuItem"
        Me.PomocToolStripMenuItem.Size = New System.Drawing.Size(57, 20)
        Me.PomocToolStripMenuItem.Text = "P&omoc"
        '
        'OProgramieToolStripMenuItem
        '
        Me.OProgramieToolStripMenuItem.Name = "OProgramieToolStripMenuItem"
        Me.OProgramieToolStripMenuItem.Size = New System.Drawing.Size(141, 22)
        Me.OProgramieToolStripMenuItem.Text = "&O Programie"
        '
        'lb_demo
        '
        Me.lb_demo.AutoSize = True
        Me.lb_demo.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(238, Byte))
        Me.lb_demo.ForeColor = System.Drawing.Color.Red
        Me.lb_demo.Location = New System.Drawing.Point(20, 571)
        Me.lb_demo.Name = "lb_demo"
        Me.lb_demo.Size = New System.Drawing.Size(227, 24)
        Me.lb_demo.TabIndex = 14
        Me.lb_demo.Text = "Wersja demonstracyjna"
        Me.lb_demo.Visible = False
        '
        'Form1
        '
        Me.AcceptButton = Me.bt_generuj
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.bt_zamknij
        Me.ClientSize = New System.Drawing.Size(990, 604)
        Me.Controls.Add(Me.lb_demo)
        Me.Controls.Add(Me.bt_dir)
        Me.Controls.Add(Me.tx_folder)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.bt_zamknij)
        Me.Controls.Add(Me.bt_generuj)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.mgx_combo)
        Me.Controls.Add(Me.Odswiez)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.dt2)
        Me.Controls.Add(Me.dt1)
        Me.Controls.Add(Me.dane)
        Me.Controls.Add(Me.MenuStrip1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "Form1"
        Me.Text = reg_proj
        CType(Me.dane, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents dane As System.Windows.Forms.DataGridView
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents dt2 As System.Windows.Forms.DateTimePicker
    Friend WithEvents dt1 As System.Windows.Forms.DateTimePicker
    Friend WithEvents Odswiez As System.Windows.Forms.LinkLabel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents mgx_combo As System.Windows.Forms.ComboBox
    Friend WithEvents bt_generuj As System.Windows.Forms.Button
    Friend WithEvents bt_zamknij As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents tx_folder As System.Windows.Forms.TextBox
    Friend WithEvents bt_dir As System.Windows.Forms.Button
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents PlikToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ZakończToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PomocToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OProgramieToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents KonfiguracjaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents lb_demo As System.Windows.Forms.Label

End Class
