Partial Class uctrlGear
    Inherits System.Windows.Forms.UserControl

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New ComponentModel.Container
        Me.ts_g = New ToolStrip
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.gb_b = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel10 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_b = New TableLayoutPanel
        Me.rb_gstdd = New System.Windows.Forms.RadioButton
        Me.rb_gstda = New System.Windows.Forms.RadioButton
        Me.lb_nrtol = New System.Windows.Forms.Label
        Me.tb_nrtol = New System.Windows.Forms.TextBox
        Me.lb_y = New System.Windows.Forms.Label
        Me.tb_y = New System.Windows.Forms.TextBox
        Me.lb_c = New System.Windows.Forms.Label
        Me.tb_c = New System.Windows.Forms.TextBox
        Me.lb_k = New System.Windows.Forms.Label
        Me.tb_k = New System.Windows.Forms.TextBox
        Me.ts_b = New ToolStrip
        Me.gb_o = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel9 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_o = New TableLayoutPanel
        Me.rb_evgeol = New System.Windows.Forms.RadioButton
        Me.rb_evgeos = New System.Windows.Forms.RadioButton
        Me.lb_not = New System.Windows.Forms.Label
        Me.tb_not = New System.Windows.Forms.TextBox
        Me.lb_evtol = New System.Windows.Forms.Label
        Me.tb_evtol = New System.Windows.Forms.TextBox
        Me.lb_figurename = New System.Windows.Forms.Label
        Me.tb_figurename = New System.Windows.Forms.TextBox
        Me.lb_xcentre = New System.Windows.Forms.Label
        Me.tb_xcentre = New System.Windows.Forms.TextBox
        Me.lb_ycentre = New System.Windows.Forms.Label
        Me.tb_ycentre = New System.Windows.Forms.TextBox
        Me.lb_angle = New System.Windows.Forms.Label
        Me.tb_angle = New System.Windows.Forms.TextBox
        Me.ts_o = New ToolStrip
        Me.gb_tr = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel8 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_tr = New TableLayoutPanel
        Me.tb_trd = New System.Windows.Forms.TextBox
        Me.lb_trd = New System.Windows.Forms.Label
        Me.tb_trdm = New System.Windows.Forms.TextBox
        Me.lb_trdm = New System.Windows.Forms.Label
        Me.tb_trma = New System.Windows.Forms.TextBox
        Me.lb_trma = New System.Windows.Forms.Label
        Me.tb_trdd = New System.Windows.Forms.TextBox
        Me.lb_trdd = New System.Windows.Forms.Label
        Me.ts_tr = New ToolStrip
        Me.gb_tt = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel7 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_tt = New TableLayoutPanel
        Me.ts_tt = New ToolStrip
        Me.tb_tzw = New System.Windows.Forms.TextBox
        Me.lb_tzw = New System.Windows.Forms.Label
        Me.tb_tw = New System.Windows.Forms.TextBox
        Me.lb_tw = New System.Windows.Forms.Label
        Me.gb_bc = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel6 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_bc = New TableLayoutPanel
        Me.ts_bc = New ToolStrip
        Me.lb_dar = New System.Windows.Forms.Label
        Me.tb_dar = New System.Windows.Forms.TextBox
        Me.lb_dfr = New System.Windows.Forms.Label
        Me.tb_dfr = New System.Windows.Forms.TextBox
        Me.lb_dafd = New System.Windows.Forms.Label
        Me.tb_dafd = New System.Windows.Forms.TextBox
        Me.lb_dafa = New System.Windows.Forms.Label
        Me.tb_dafa = New System.Windows.Forms.TextBox
        Me.lb_dffd = New System.Windows.Forms.Label
        Me.tb_dffd = New System.Windows.Forms.TextBox
        Me.lb_dffa = New System.Windows.Forms.Label
        Me.tb_dffa = New System.Windows.Forms.TextBox
        Me.gb_d = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel5 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_d = New TableLayoutPanel
        Me.ts_d = New ToolStrip
        Me.tb_da = New System.Windows.Forms.TextBox
        Me.lb_da = New System.Windows.Forms.Label
        Me.tb_df = New System.Windows.Forms.TextBox
        Me.lb_df = New System.Windows.Forms.Label
        Me.gb_pr = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel4 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_pr = New TableLayoutPanel
        Me.ts_pr = New ToolStrip
        Me.tb_rd = New System.Windows.Forms.TextBox
        Me.lb_rd = New System.Windows.Forms.Label
        Me.tb_rdm = New System.Windows.Forms.TextBox
        Me.lb_rdm = New System.Windows.Forms.Label
        Me.tb_rma = New System.Windows.Forms.TextBox
        Me.lb_rma = New System.Windows.Forms.Label
        Me.gb_pt = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel3 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_pt = New TableLayoutPanel
        Me.ts_pt = New ToolStrip
        Me.tb_zw = New System.Windows.Forms.TextBox
        Me.lb_zw = New System.Windows.Forms.Label
        Me.tb_w = New System.Windows.Forms.TextBox
        Me.lb_w = New System.Windows.Forms.Label
        Me.gb_p = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel2 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_p = New TableLayoutPanel
        Me.ts_p = New ToolStrip
        Me.tb_v = New System.Windows.Forms.TextBox
        Me.lb_v = New System.Windows.Forms.Label
        Me.tb_x = New System.Windows.Forms.TextBox
        Me.lb_x = New System.Windows.Forms.Label
        Me.tb_s = New System.Windows.Forms.TextBox
        Me.lb_s = New System.Windows.Forms.Label
        Me.tb_e = New System.Windows.Forms.TextBox
        Me.lb_e = New System.Windows.Forms.Label
        Me.tb_sb = New System.Windows.Forms.TextBox
        Me.lb_sb = New System.Windows.Forms.Label
        Me.tb_eb = New System.Windows.Forms.TextBox
        Me.lb_eb = New System.Windows.Forms.Label
        Me.gb_m = New Infragistics.Win.Misc.UltraExpandableGroupBox
        Me.UltraExpandableGroupBoxPanel1 = New Infragistics.Win.Misc.UltraExpandableGroupBoxPanel
        Me.tp_m = New TableLayoutPanel
        Me.rb_gte = New System.Windows.Forms.RadioButton
        Me.rb_gti = New System.Windows.Forms.RadioButton
        Me.lb_m = New System.Windows.Forms.Label
        Me.tb_m = New System.Windows.Forms.TextBox
        Me.lb_z = New System.Windows.Forms.Label
        Me.tb_z = New System.Windows.Forms.TextBox
        Me.lb_d = New System.Windows.Forms.Label
        Me.tb_d = New System.Windows.Forms.TextBox
        Me.lb_a = New System.Windows.Forms.Label
        Me.tb_a = New System.Windows.Forms.TextBox
        Me.lb_db = New System.Windows.Forms.Label
        Me.tb_db = New System.Windows.Forms.TextBox
        Me.ts_m = New ToolStrip
        Me.m_UltraToolTipManager = New Infragistics.Win.UltraWinToolTip.UltraToolTipManager(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.gb_b, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_b.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel10.SuspendLayout()
        Me.tp_b.SuspendLayout()
        CType(Me.gb_o, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_o.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel9.SuspendLayout()
        Me.tp_o.SuspendLayout()
        CType(Me.gb_tr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_tr.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel8.SuspendLayout()
        Me.tp_tr.SuspendLayout()
        CType(Me.gb_tt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_tt.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel7.SuspendLayout()
        Me.tp_tt.SuspendLayout()
        CType(Me.gb_bc, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_bc.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel6.SuspendLayout()
        Me.tp_bc.SuspendLayout()
        CType(Me.gb_d, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_d.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel5.SuspendLayout()
        Me.tp_d.SuspendLayout()
        CType(Me.gb_pr, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_pr.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel4.SuspendLayout()
        Me.tp_pr.SuspendLayout()
        CType(Me.gb_pt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_pt.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel3.SuspendLayout()
        Me.tp_pt.SuspendLayout()
        CType(Me.gb_p, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_p.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel2.SuspendLayout()
        Me.tp_p.SuspendLayout()
        CType(Me.gb_m, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gb_m.SuspendLayout()
        Me.UltraExpandableGroupBoxPanel1.SuspendLayout()
        Me.tp_m.SuspendLayout()
        Me.SuspendLayout()
        '
        'ts_g
        '
        Me.ts_g.BackColor = System.Drawing.Color.Transparent
        Me.ts_g.Location = New System.Drawing.Point(0, 0)
        Me.ts_g.Name = "ts_g"
        Me.ts_g.Size = New System.Drawing.Size(261, 25)
        Me.ts_g.TabIndex = 0
        Me.ts_g.Text = "ToolStrip1"
        '
        'Panel1
        '
        Me.Panel1.AutoScroll = True
        Me.Panel1.Controls.Add(Me.gb_b)
        Me.Panel1.Controls.Add(Me.gb_o)
        Me.Panel1.Controls.Add(Me.gb_tr)
        Me.Panel1.Controls.Add(Me.gb_tt)
        Me.Panel1.Controls.Add(Me.gb_bc)
        Me.Panel1.Controls.Add(Me.gb_d)
        Me.Panel1.Controls.Add(Me.gb_pr)
        Me.Panel1.Controls.Add(Me.gb_pt)
        Me.Panel1.Controls.Add(Me.gb_p)
        Me.Panel1.Controls.Add(Me.gb_m)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Location = New System.Drawing.Point(0, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(261, 517)
        Me.Panel1.TabIndex = 1
        '
        'gb_b
        '
        Me.gb_b.Controls.Add(Me.UltraExpandableGroupBoxPanel10)
        Me.gb_b.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_b.Expanded = False
        Me.gb_b.ExpandedSize = New System.Drawing.Size(261, 163)
        Me.gb_b.Location = New System.Drawing.Point(0, 189)
        Me.gb_b.Name = "gb_b"
        Me.gb_b.Size = New System.Drawing.Size(261, 21)
        Me.gb_b.TabIndex = 9
        Me.gb_b.Text = "b"
        '
        'UltraExpandableGroupBoxPanel10
        '
        Me.UltraExpandableGroupBoxPanel10.Controls.Add(Me.tp_b)
        Me.UltraExpandableGroupBoxPanel10.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel10.Name = "UltraExpandableGroupBoxPanel10"
        Me.UltraExpandableGroupBoxPanel10.Size = New System.Drawing.Size(255, 141)
        Me.UltraExpandableGroupBoxPanel10.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel10.Visible = False
        '
        'tp_b
        '
        Me.tp_b.AutoSize = True
        Me.tp_b.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tp_b.ColumnCount = 3
        Me.tp_b.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_b.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_b.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_b.Controls.Add(Me.rb_gstdd, 1, 0)
        Me.tp_b.Controls.Add(Me.rb_gstda, 2, 0)
        Me.tp_b.Controls.Add(Me.lb_nrtol, 0, 1)
        Me.tp_b.Controls.Add(Me.tb_nrtol, 1, 1)
        Me.tp_b.Controls.Add(Me.lb_y, 0, 2)
        Me.tp_b.Controls.Add(Me.tb_y, 1, 2)
        Me.tp_b.Controls.Add(Me.lb_c, 0, 3)
        Me.tp_b.Controls.Add(Me.tb_c, 1, 3)
        Me.tp_b.Controls.Add(Me.lb_k, 0, 4)
        Me.tp_b.Controls.Add(Me.tb_k, 1, 4)
        Me.tp_b.Controls.Add(Me.ts_b, 0, 5)
        Me.tp_b.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_b.Location = New System.Drawing.Point(0, 0)
        Me.tp_b.Name = "tp_b"
        Me.tp_b.RowCount = 6
        Me.tp_b.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_b.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_b.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_b.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_b.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_b.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_b.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_b.Size = New System.Drawing.Size(255, 141)
        Me.tp_b.TabIndex = 0
        '
        'rb_gstdd
        '
        Me.rb_gstdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rb_gstdd.Location = New System.Drawing.Point(54, 3)
        Me.rb_gstdd.Name = "rb_gstdd"
        Me.rb_gstdd.Size = New System.Drawing.Size(96, 17)
        Me.rb_gstdd.TabIndex = 0
        Me.rb_gstdd.TabStop = True
        Me.rb_gstdd.Text = "gstdd"
        Me.rb_gstdd.UseVisualStyleBackColor = True
        '
        'rb_gstda
        '
        Me.rb_gstda.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rb_gstda.Location = New System.Drawing.Point(156, 3)
        Me.rb_gstda.Name = "rb_gstda"
        Me.rb_gstda.Size = New System.Drawing.Size(96, 17)
        Me.rb_gstda.TabIndex = 1
        Me.rb_gstda.TabStop = True
        Me.rb_gstda.Text = "gstda"
        Me.rb_gstda.UseVisualStyleBackColor = True
        '
        'lb_nrtol
        '
        Me.lb_nrtol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_nrtol.Location = New System.Drawing.Point(3, 23)
        Me.lb_nrtol.Name = "lb_nrtol"
        Me.lb_nrtol.Size = New System.Drawing.Size(45, 23)
        Me.lb_nrtol.TabIndex = 2
        Me.lb_nrtol.Text = "nrtol"
        '
        'tb_nrtol
        '
        Me.tp_b.SetColumnSpan(Me.tb_nrtol, 2)
        Me.tb_nrtol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_nrtol.Location = New System.Drawing.Point(54, 26)
        Me.tb_nrtol.Name = "tb_nrtol"
        Me.tb_nrtol.Size = New System.Drawing.Size(198, 20)
        Me.tb_nrtol.TabIndex = 3
        '
        'lb_y
        '
        Me.lb_y.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_y.Location = New System.Drawing.Point(3, 46)
        Me.lb_y.Name = "lb_y"
        Me.lb_y.Size = New System.Drawing.Size(45, 23)
        Me.lb_y.TabIndex = 4
        Me.lb_y.Text = "z"
        '
        'tb_y
        '
        Me.tp_b.SetColumnSpan(Me.tb_y, 2)
        Me.tb_y.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_y.Location = New System.Drawing.Point(54, 49)
        Me.tb_y.Name = "tb_y"
        Me.tb_y.Size = New System.Drawing.Size(198, 20)
        Me.tb_y.TabIndex = 5
        '
        'lb_c
        '
        Me.lb_c.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_c.Location = New System.Drawing.Point(3, 69)
        Me.lb_c.Name = "lb_c"
        Me.lb_c.Size = New System.Drawing.Size(45, 23)
        Me.lb_c.TabIndex = 6
        Me.lb_c.Text = "d"
        '
        'tb_c
        '
        Me.tp_b.SetColumnSpan(Me.tb_c, 2)
        Me.tb_c.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_c.Location = New System.Drawing.Point(54, 72)
        Me.tb_c.Name = "tb_c"
        Me.tb_c.Size = New System.Drawing.Size(198, 20)
        Me.tb_c.TabIndex = 7
        '
        'lb_k
        '
        Me.lb_k.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_k.Location = New System.Drawing.Point(3, 92)
        Me.lb_k.Name = "lb_k"
        Me.lb_k.Size = New System.Drawing.Size(45, 23)
        Me.lb_k.TabIndex = 8
        Me.lb_k.Text = "a"
        '
        'tb_k
        '
        Me.tp_b.SetColumnSpan(Me.tb_k, 2)
        Me.tb_k.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_k.Location = New System.Drawing.Point(54, 95)
        Me.tb_k.Name = "tb_k"
        Me.tb_k.Size = New System.Drawing.Size(198, 20)
        Me.tb_k.TabIndex = 9
        '
        'ts_b
        '
        Me.ts_b.BackColor = System.Drawing.Color.Transparent
        Me.tp_b.SetColumnSpan(Me.ts_b, 3)
        Me.ts_b.Location = New System.Drawing.Point(0, 115)
        Me.ts_b.Name = "ts_b"
        Me.ts_b.Size = New System.Drawing.Size(255, 25)
        Me.ts_b.TabIndex = 12
        Me.ts_b.Text = "ToolStrip1"
        '
        'gb_o
        '
        Me.gb_o.Controls.Add(Me.UltraExpandableGroupBoxPanel9)
        Me.gb_o.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_o.Expanded = False
        Me.gb_o.ExpandedSize = New System.Drawing.Size(261, 118)
        Me.gb_o.Location = New System.Drawing.Point(0, 168)
        Me.gb_o.Name = "gb_o"
        Me.gb_o.Size = New System.Drawing.Size(261, 21)
        Me.gb_o.TabIndex = 8
        Me.gb_o.Text = "o"
        '
        'UltraExpandableGroupBoxPanel9
        '
        Me.UltraExpandableGroupBoxPanel9.Controls.Add(Me.tp_o)
        Me.UltraExpandableGroupBoxPanel9.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel9.Name = "UltraExpandableGroupBoxPanel9"
        Me.UltraExpandableGroupBoxPanel9.Size = New System.Drawing.Size(255, 162)
        Me.UltraExpandableGroupBoxPanel9.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel9.Visible = False
        '
        'tp_o
        '
        Me.tp_o.AutoSize = True
        Me.tp_o.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tp_o.ColumnCount = 7
        Me.tp_o.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_o.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_o.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_o.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tp_o.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tp_o.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tp_o.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tp_o.Controls.Add(Me.rb_evgeol, 1, 0)
        Me.tp_o.Controls.Add(Me.rb_evgeos, 2, 0)
        Me.tp_o.Controls.Add(Me.lb_not, 0, 1)
        Me.tp_o.Controls.Add(Me.tb_not, 1, 1)
        Me.tp_o.Controls.Add(Me.lb_evtol, 0, 2)
        Me.tp_o.Controls.Add(Me.tb_evtol, 1, 2)
        Me.tp_o.Controls.Add(Me.lb_figurename, 0, 3)
        Me.tp_o.Controls.Add(Me.tb_figurename, 1, 3)
        Me.tp_o.Controls.Add(Me.lb_xcentre, 0, 4)
        Me.tp_o.Controls.Add(Me.tb_xcentre, 1, 4)
        Me.tp_o.Controls.Add(Me.lb_ycentre, 0, 5)
        Me.tp_o.Controls.Add(Me.tb_ycentre, 1, 5)
        Me.tp_o.Controls.Add(Me.lb_angle, 0, 6)
        Me.tp_o.Controls.Add(Me.tb_angle, 1, 6)
        Me.tp_o.Controls.Add(Me.ts_o, 0, 7)
        Me.tp_o.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_o.Location = New System.Drawing.Point(0, 0)
        Me.tp_o.Name = "tp_o"
        Me.tp_o.RowCount = 7
        Me.tp_o.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_o.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_o.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_o.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_o.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_o.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_o.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_o.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tp_o.Size = New System.Drawing.Size(255, 162)
        Me.tp_o.TabIndex = 0
        '
        'rb_evgeol
        '
        Me.rb_evgeol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rb_evgeol.Location = New System.Drawing.Point(38, 3)
        Me.rb_evgeol.Name = "rb_evgeol"
        Me.rb_evgeol.Size = New System.Drawing.Size(64, 17)
        Me.rb_evgeol.TabIndex = 0
        Me.rb_evgeol.TabStop = True
        Me.rb_evgeol.Text = "evgeol"
        Me.rb_evgeol.UseVisualStyleBackColor = True
        '
        'rb_evgeos
        '
        Me.rb_evgeos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rb_evgeos.Location = New System.Drawing.Point(108, 3)
        Me.rb_evgeos.Name = "rb_evgeos"
        Me.rb_evgeos.Size = New System.Drawing.Size(64, 17)
        Me.rb_evgeos.TabIndex = 1
        Me.rb_evgeos.TabStop = True
        Me.rb_evgeos.Text = "evgeos"
        Me.rb_evgeos.UseVisualStyleBackColor = True
        '
        'lb_not
        '
        Me.lb_not.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_not.Location = New System.Drawing.Point(3, 23)
        Me.lb_not.Name = "lb_not"
        Me.lb_not.Size = New System.Drawing.Size(29, 23)
        Me.lb_not.TabIndex = 2
        Me.lb_not.Text = "not"
        '
        'tb_not
        '
        Me.tp_o.SetColumnSpan(Me.tb_not, 2)
        Me.tb_not.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_not.Location = New System.Drawing.Point(38, 26)
        Me.tb_not.Name = "tb_not"
        Me.tb_not.Size = New System.Drawing.Size(134, 20)
        Me.tb_not.TabIndex = 3
        '
        'lb_evtol
        '
        Me.lb_evtol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_evtol.Location = New System.Drawing.Point(3, 46)
        Me.lb_evtol.Name = "lb_evtol"
        Me.lb_evtol.Size = New System.Drawing.Size(29, 23)
        Me.lb_evtol.TabIndex = 4
        Me.lb_evtol.Text = "evtol"
        '
        'tb_evtol
        '
        Me.tp_o.SetColumnSpan(Me.tb_evtol, 2)
        Me.tb_evtol.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_evtol.Location = New System.Drawing.Point(38, 49)
        Me.tb_evtol.Name = "tb_evtol"
        Me.tb_evtol.Size = New System.Drawing.Size(134, 20)
        Me.tb_evtol.TabIndex = 5
        '
        'lb_figurename
        '
        Me.lb_figurename.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_figurename.Location = New System.Drawing.Point(3, 69)
        Me.lb_figurename.Name = "lb_figurename"
        Me.lb_figurename.Size = New System.Drawing.Size(29, 23)
        Me.lb_figurename.TabIndex = 6
        Me.lb_figurename.Text = "figurename"
        '
        'tb_figurename
        '
        Me.tp_o.SetColumnSpan(Me.tb_figurename, 2)
        Me.tb_figurename.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_figurename.Location = New System.Drawing.Point(38, 72)
        Me.tb_figurename.Name = "tb_figurename"
        Me.tb_figurename.Size = New System.Drawing.Size(134, 20)
        Me.tb_figurename.TabIndex = 7
        '
        'lb_xcentre
        '
        Me.lb_xcentre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_xcentre.Location = New System.Drawing.Point(3, 92)
        Me.lb_xcentre.Name = "lb_xcentre"
        Me.lb_xcentre.Size = New System.Drawing.Size(29, 23)
        Me.lb_xcentre.TabIndex = 8
        Me.lb_xcentre.Text = "xcentre"
        '
        'tb_xcentre
        '
        Me.tp_o.SetColumnSpan(Me.tb_xcentre, 2)
        Me.tb_xcentre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_xcentre.Location = New System.Drawing.Point(38, 95)
        Me.tb_xcentre.Name = "tb_xcentre"
        Me.tb_xcentre.Size = New System.Drawing.Size(134, 20)
        Me.tb_xcentre.TabIndex = 9
        '
        'lb_ycentre
        '
        Me.lb_ycentre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_ycentre.Location = New System.Drawing.Point(3, 115)
        Me.lb_ycentre.Name = "lb_ycentre"
        Me.lb_ycentre.Size = New System.Drawing.Size(29, 23)
        Me.lb_ycentre.TabIndex = 10
        Me.lb_ycentre.Text = "ycentre"
        '
        'tb_ycentre
        '
        Me.tp_o.SetColumnSpan(Me.tb_ycentre, 2)
        Me.tb_ycentre.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_ycentre.Location = New System.Drawing.Point(38, 118)
        Me.tb_ycentre.Name = "tb_ycentre"
        Me.tb_ycentre.Size = New System.Drawing.Size(134, 20)
        Me.tb_ycentre.TabIndex = 11
        '
        'lb_angle
        '
        Me.lb_angle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_angle.Location = New System.Drawing.Point(3, 138)
        Me.lb_angle.Name = "lb_angle"
        Me.lb_angle.Size = New System.Drawing.Size(29, 23)
        Me.lb_angle.TabIndex = 12
        Me.lb_angle.Text = "angle"
        '
        'tb_angle
        '
        Me.tp_o.SetColumnSpan(Me.tb_angle, 2)
        Me.tb_angle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_angle.Location = New System.Drawing.Point(38, 141)
        Me.tb_angle.Name = "tb_angle"
        Me.tb_angle.Size = New System.Drawing.Size(134, 20)
        Me.tb_angle.TabIndex = 13
        '
        'ts_o
        '
        Me.ts_o.BackColor = System.Drawing.Color.Transparent
        Me.tp_o.SetColumnSpan(Me.ts_o, 3)
        Me.ts_o.Location = New System.Drawing.Point(0, 161)
        Me.ts_o.Name = "ts_o"
        Me.ts_o.Size = New System.Drawing.Size(175, 20)
        Me.ts_o.TabIndex = 14
        Me.ts_o.Text = "ToolStrip1"
        '
        'gb_tr
        '
        Me.gb_tr.Controls.Add(Me.UltraExpandableGroupBoxPanel8)
        Me.gb_tr.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_tr.Expanded = False
        Me.gb_tr.ExpandedSize = New System.Drawing.Size(261, 137)
        Me.gb_tr.Location = New System.Drawing.Point(0, 147)
        Me.gb_tr.Name = "gb_tr"
        Me.gb_tr.Size = New System.Drawing.Size(261, 21)
        Me.gb_tr.TabIndex = 7
        Me.gb_tr.Text = "tr"
        '
        'UltraExpandableGroupBoxPanel8
        '
        Me.UltraExpandableGroupBoxPanel8.Controls.Add(Me.tp_tr)
        Me.UltraExpandableGroupBoxPanel8.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel8.Name = "UltraExpandableGroupBoxPanel8"
        Me.UltraExpandableGroupBoxPanel8.Size = New System.Drawing.Size(255, 94)
        Me.UltraExpandableGroupBoxPanel8.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel8.Visible = False
        '
        'tp_tr
        '
        Me.tp_tr.ColumnCount = 3
        Me.tp_tr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_tr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_tr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_tr.Controls.Add(Me.tb_trd, 1, 0)
        Me.tp_tr.Controls.Add(Me.lb_trd, 0, 0)
        Me.tp_tr.Controls.Add(Me.tb_trdm, 1, 1)
        Me.tp_tr.Controls.Add(Me.lb_trdm, 0, 1)
        Me.tp_tr.Controls.Add(Me.tb_trma, 1, 2)
        Me.tp_tr.Controls.Add(Me.lb_trma, 0, 2)
        Me.tp_tr.Controls.Add(Me.tb_trdd, 1, 3)
        Me.tp_tr.Controls.Add(Me.lb_trdd, 0, 3)
        Me.tp_tr.Controls.Add(Me.ts_tr, 0, 4)
        Me.tp_tr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_tr.Location = New System.Drawing.Point(0, 0)
        Me.tp_tr.Name = "tp_tr"
        Me.tp_tr.RowCount = 5
        Me.tp_tr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_tr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_tr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_tr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tp_tr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tp_tr.Size = New System.Drawing.Size(255, 94)
        Me.tp_tr.TabIndex = 0
        '
        'tb_trd
        '
        Me.tp_tr.SetColumnSpan(Me.tb_trd, 2)
        Me.tb_trd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_trd.Location = New System.Drawing.Point(54, 3)
        Me.tb_trd.Name = "tb_trd"
        Me.tb_trd.Size = New System.Drawing.Size(198, 20)
        Me.tb_trd.TabIndex = 5
        '
        'lb_trd
        '
        Me.lb_trd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_trd.Location = New System.Drawing.Point(3, 0)
        Me.lb_trd.Name = "lb_trd"
        Me.lb_trd.Size = New System.Drawing.Size(45, 23)
        Me.lb_trd.TabIndex = 4
        Me.lb_trd.Text = "trd"
        '
        'tb_trdm
        '
        Me.tp_tr.SetColumnSpan(Me.tb_trdm, 2)
        Me.tb_trdm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_trdm.Location = New System.Drawing.Point(54, 26)
        Me.tb_trdm.Name = "tb_trdm"
        Me.tb_trdm.Size = New System.Drawing.Size(198, 20)
        Me.tb_trdm.TabIndex = 7
        '
        'lb_trdm
        '
        Me.lb_trdm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_trdm.Location = New System.Drawing.Point(3, 23)
        Me.lb_trdm.Name = "lb_trdm"
        Me.lb_trdm.Size = New System.Drawing.Size(45, 23)
        Me.lb_trdm.TabIndex = 6
        Me.lb_trdm.Text = "trdm"
        '
        'tb_trma
        '
        Me.tp_tr.SetColumnSpan(Me.tb_trma, 2)
        Me.tb_trma.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_trma.Location = New System.Drawing.Point(54, 49)
        Me.tb_trma.Name = "tb_trma"
        Me.tb_trma.Size = New System.Drawing.Size(198, 20)
        Me.tb_trma.TabIndex = 7
        '
        'lb_trma
        '
        Me.lb_trma.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_trma.Location = New System.Drawing.Point(3, 46)
        Me.lb_trma.Name = "lb_trma"
        Me.lb_trma.Size = New System.Drawing.Size(45, 23)
        Me.lb_trma.TabIndex = 6
        Me.lb_trma.Text = "trma"
        '
        'tb_trdd
        '
        Me.tp_tr.SetColumnSpan(Me.tb_trdd, 2)
        Me.tb_trdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_trdd.Location = New System.Drawing.Point(54, 72)
        Me.tb_trdd.Name = "tb_trdd"
        Me.tb_trdd.Size = New System.Drawing.Size(198, 20)
        Me.tb_trdd.TabIndex = 9
        '
        'lb_trdd
        '
        Me.lb_trdd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_trdd.Location = New System.Drawing.Point(3, 69)
        Me.lb_trdd.Name = "lb_trdd"
        Me.lb_trdd.Size = New System.Drawing.Size(45, 20)
        Me.lb_trdd.TabIndex = 8
        Me.lb_trdd.Text = "trdd"
        '
        'ts_tr
        '
        Me.ts_tr.BackColor = System.Drawing.Color.Transparent
        Me.tp_tr.SetColumnSpan(Me.ts_tr, 3)
        Me.ts_tr.Location = New System.Drawing.Point(0, 89)
        Me.ts_tr.Name = "ts_tr"
        Me.ts_tr.Size = New System.Drawing.Size(255, 20)
        Me.ts_tr.TabIndex = 17
        Me.ts_tr.Text = "ToolStrip1"
        '
        'gb_tt
        '
        Me.gb_tt.Controls.Add(Me.UltraExpandableGroupBoxPanel7)
        Me.gb_tt.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_tt.Expanded = False
        Me.gb_tt.ExpandedSize = New System.Drawing.Size(261, 94)
        Me.gb_tt.Location = New System.Drawing.Point(0, 126)
        Me.gb_tt.Name = "gb_tt"
        Me.gb_tt.Size = New System.Drawing.Size(261, 21)
        Me.gb_tt.TabIndex = 6
        Me.gb_tt.Text = "tt"
        '
        'UltraExpandableGroupBoxPanel7
        '
        Me.UltraExpandableGroupBoxPanel7.Controls.Add(Me.tp_tt)
        Me.UltraExpandableGroupBoxPanel7.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel7.Name = "UltraExpandableGroupBoxPanel7"
        Me.UltraExpandableGroupBoxPanel7.Size = New System.Drawing.Size(255, 69)
        Me.UltraExpandableGroupBoxPanel7.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel7.Visible = False
        '
        'tp_tt
        '
        Me.tp_tt.ColumnCount = 3
        Me.tp_tt.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_tt.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_tt.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_tt.Controls.Add(Me.ts_tt, 0, 2)
        Me.tp_tt.Controls.Add(Me.tb_tzw, 1, 0)
        Me.tp_tt.Controls.Add(Me.lb_tzw, 0, 0)
        Me.tp_tt.Controls.Add(Me.tb_tw, 1, 1)
        Me.tp_tt.Controls.Add(Me.lb_tw, 0, 1)
        Me.tp_tt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_tt.Location = New System.Drawing.Point(0, 0)
        Me.tp_tt.Name = "tp_tt"
        Me.tp_tt.RowCount = 3
        Me.tp_tt.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_tt.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_tt.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_tt.Size = New System.Drawing.Size(255, 69)
        Me.tp_tt.TabIndex = 0
        '
        'ts_tt
        '
        Me.tp_tt.SetColumnSpan(Me.ts_tt, 3)
        Me.ts_tt.Location = New System.Drawing.Point(0, 46)
        Me.ts_tt.Name = "ts_tt"
        Me.ts_tt.Size = New System.Drawing.Size(255, 23)
        Me.ts_tt.TabIndex = 16
        Me.ts_tt.Text = "ts_tt"
        '
        'tb_tzw
        '
        Me.tp_tt.SetColumnSpan(Me.tb_tzw, 2)
        Me.tb_tzw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_tzw.Location = New System.Drawing.Point(54, 3)
        Me.tb_tzw.Name = "tb_tzw"
        Me.tb_tzw.Size = New System.Drawing.Size(198, 20)
        Me.tb_tzw.TabIndex = 5
        '
        'lb_tzw
        '
        Me.lb_tzw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_tzw.Location = New System.Drawing.Point(3, 0)
        Me.lb_tzw.Name = "lb_tzw"
        Me.lb_tzw.Size = New System.Drawing.Size(45, 23)
        Me.lb_tzw.TabIndex = 4
        Me.lb_tzw.Text = "tzw"
        '
        'tb_tw
        '
        Me.tp_tt.SetColumnSpan(Me.tb_tw, 2)
        Me.tb_tw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_tw.Location = New System.Drawing.Point(54, 26)
        Me.tb_tw.Name = "tb_tw"
        Me.tb_tw.Size = New System.Drawing.Size(198, 20)
        Me.tb_tw.TabIndex = 7
        '
        'lb_tw
        '
        Me.lb_tw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_tw.Location = New System.Drawing.Point(3, 23)
        Me.lb_tw.Name = "lb_tw"
        Me.lb_tw.Size = New System.Drawing.Size(45, 23)
        Me.lb_tw.TabIndex = 6
        Me.lb_tw.Text = "w"
        '
        'gb_bc
        '
        Me.gb_bc.Controls.Add(Me.UltraExpandableGroupBoxPanel6)
        Me.gb_bc.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_bc.Expanded = False
        Me.gb_bc.ExpandedSize = New System.Drawing.Size(261, 186)
        Me.gb_bc.Location = New System.Drawing.Point(0, 105)
        Me.gb_bc.Name = "gb_bc"
        Me.gb_bc.Size = New System.Drawing.Size(261, 21)
        Me.gb_bc.TabIndex = 5
        Me.gb_bc.Text = "bc"
        '
        'UltraExpandableGroupBoxPanel6
        '
        Me.UltraExpandableGroupBoxPanel6.Controls.Add(Me.tp_bc)
        Me.UltraExpandableGroupBoxPanel6.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel6.Name = "UltraExpandableGroupBoxPanel6"
        Me.UltraExpandableGroupBoxPanel6.Size = New System.Drawing.Size(255, 164)
        Me.UltraExpandableGroupBoxPanel6.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel6.Visible = False
        '
        'tp_bc
        '
        Me.tp_bc.ColumnCount = 3
        Me.tp_bc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_bc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_bc.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_bc.Controls.Add(Me.ts_bc, 0, 6)
        Me.tp_bc.Controls.Add(Me.lb_dar, 0, 0)
        Me.tp_bc.Controls.Add(Me.tb_dar, 1, 0)
        Me.tp_bc.Controls.Add(Me.lb_dfr, 0, 1)
        Me.tp_bc.Controls.Add(Me.tb_dfr, 1, 1)
        Me.tp_bc.Controls.Add(Me.lb_dafd, 0, 2)
        Me.tp_bc.Controls.Add(Me.tb_dafd, 1, 2)
        Me.tp_bc.Controls.Add(Me.lb_dafa, 0, 3)
        Me.tp_bc.Controls.Add(Me.tb_dafa, 1, 3)
        Me.tp_bc.Controls.Add(Me.lb_dffd, 0, 4)
        Me.tp_bc.Controls.Add(Me.tb_dffd, 1, 4)
        Me.tp_bc.Controls.Add(Me.lb_dffa, 0, 5)
        Me.tp_bc.Controls.Add(Me.tb_dffa, 1, 5)
        Me.tp_bc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_bc.Location = New System.Drawing.Point(0, 0)
        Me.tp_bc.Name = "tp_bc"
        Me.tp_bc.RowCount = 7
        Me.tp_bc.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_bc.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_bc.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_bc.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_bc.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_bc.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_bc.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_bc.Size = New System.Drawing.Size(255, 164)
        Me.tp_bc.TabIndex = 0
        '
        'ts_bc
        '
        Me.ts_bc.BackColor = System.Drawing.Color.Transparent
        Me.tp_bc.SetColumnSpan(Me.ts_bc, 3)
        Me.ts_bc.Location = New System.Drawing.Point(0, 138)
        Me.ts_bc.Name = "ts_bc"
        Me.ts_bc.Size = New System.Drawing.Size(255, 25)
        Me.ts_bc.TabIndex = 15
        Me.ts_bc.Text = "ToolStrip1"
        '
        'lb_dar
        '
        Me.lb_dar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_dar.Location = New System.Drawing.Point(3, 0)
        Me.lb_dar.Name = "lb_dar"
        Me.lb_dar.Size = New System.Drawing.Size(45, 23)
        Me.lb_dar.TabIndex = 3
        Me.lb_dar.Text = "dar"
        '
        'tb_dar
        '
        Me.tp_bc.SetColumnSpan(Me.tb_dar, 2)
        Me.tb_dar.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_dar.Location = New System.Drawing.Point(54, 3)
        Me.tb_dar.Name = "tb_dar"
        Me.tb_dar.Size = New System.Drawing.Size(198, 20)
        Me.tb_dar.TabIndex = 4
        '
        'lb_dfr
        '
        Me.lb_dfr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_dfr.Location = New System.Drawing.Point(3, 23)
        Me.lb_dfr.Name = "lb_dfr"
        Me.lb_dfr.Size = New System.Drawing.Size(45, 23)
        Me.lb_dfr.TabIndex = 5
        Me.lb_dfr.Text = "dfr"
        '
        'tb_dfr
        '
        Me.tp_bc.SetColumnSpan(Me.tb_dfr, 2)
        Me.tb_dfr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_dfr.Location = New System.Drawing.Point(54, 26)
        Me.tb_dfr.Name = "tb_dfr"
        Me.tb_dfr.Size = New System.Drawing.Size(198, 20)
        Me.tb_dfr.TabIndex = 6
        '
        'lb_dafd
        '
        Me.lb_dafd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_dafd.Location = New System.Drawing.Point(3, 46)
        Me.lb_dafd.Name = "lb_dafd"
        Me.lb_dafd.Size = New System.Drawing.Size(45, 23)
        Me.lb_dafd.TabIndex = 7
        Me.lb_dafd.Text = "dafd"
        '
        'tb_dafd
        '
        Me.tp_bc.SetColumnSpan(Me.tb_dafd, 2)
        Me.tb_dafd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_dafd.Location = New System.Drawing.Point(54, 49)
        Me.tb_dafd.Name = "tb_dafd"
        Me.tb_dafd.Size = New System.Drawing.Size(198, 20)
        Me.tb_dafd.TabIndex = 8
        '
        'lb_dafa
        '
        Me.lb_dafa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_dafa.Location = New System.Drawing.Point(3, 69)
        Me.lb_dafa.Name = "lb_dafa"
        Me.lb_dafa.Size = New System.Drawing.Size(45, 23)
        Me.lb_dafa.TabIndex = 9
        Me.lb_dafa.Text = "dafa"
        '
        'tb_dafa
        '
        Me.tp_bc.SetColumnSpan(Me.tb_dafa, 2)
        Me.tb_dafa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_dafa.Location = New System.Drawing.Point(54, 72)
        Me.tb_dafa.Name = "tb_dafa"
        Me.tb_dafa.Size = New System.Drawing.Size(198, 20)
        Me.tb_dafa.TabIndex = 10
        '
        'lb_dffd
        '
        Me.lb_dffd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_dffd.Location = New System.Drawing.Point(3, 92)
        Me.lb_dffd.Name = "lb_dffd"
        Me.lb_dffd.Size = New System.Drawing.Size(45, 23)
        Me.lb_dffd.TabIndex = 11
        Me.lb_dffd.Text = "dffd"
        '
        'tb_dffd
        '
        Me.tp_bc.SetColumnSpan(Me.tb_dffd, 2)
        Me.tb_dffd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_dffd.Location = New System.Drawing.Point(54, 95)
        Me.tb_dffd.Name = "tb_dffd"
        Me.tb_dffd.Size = New System.Drawing.Size(198, 20)
        Me.tb_dffd.TabIndex = 12
        '
        'lb_dffa
        '
        Me.lb_dffa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_dffa.Location = New System.Drawing.Point(3, 115)
        Me.lb_dffa.Name = "lb_dffa"
        Me.lb_dffa.Size = New System.Drawing.Size(45, 23)
        Me.lb_dffa.TabIndex = 13
        Me.lb_dffa.Text = "dffa"
        '
        'tb_dffa
        '
        Me.tp_bc.SetColumnSpan(Me.tb_dffa, 2)
        Me.tb_dffa.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_dffa.Location = New System.Drawing.Point(54, 118)
        Me.tb_dffa.Name = "tb_dffa"
        Me.tb_dffa.Size = New System.Drawing.Size(198, 20)
        Me.tb_dffa.TabIndex = 14
        '
        'gb_d
        '
        Me.gb_d.Controls.Add(Me.UltraExpandableGroupBoxPanel5)
        Me.gb_d.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_d.Expanded = False
        Me.gb_d.ExpandedSize = New System.Drawing.Size(261, 91)
        Me.gb_d.Location = New System.Drawing.Point(0, 84)
        Me.gb_d.Name = "gb_d"
        Me.gb_d.Size = New System.Drawing.Size(261, 21)
        Me.gb_d.TabIndex = 4
        Me.gb_d.Text = "d"
        '
        'UltraExpandableGroupBoxPanel5
        '
        Me.UltraExpandableGroupBoxPanel5.Controls.Add(Me.tp_d)
        Me.UltraExpandableGroupBoxPanel5.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel5.Name = "UltraExpandableGroupBoxPanel5"
        Me.UltraExpandableGroupBoxPanel5.Size = New System.Drawing.Size(255, 69)
        Me.UltraExpandableGroupBoxPanel5.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel5.Visible = False
        '
        'tp_d
        '
        Me.tp_d.ColumnCount = 3
        Me.tp_d.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_d.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_d.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_d.Controls.Add(Me.ts_d, 0, 2)
        Me.tp_d.Controls.Add(Me.tb_da, 1, 0)
        Me.tp_d.Controls.Add(Me.lb_da, 0, 0)
        Me.tp_d.Controls.Add(Me.tb_df, 1, 1)
        Me.tp_d.Controls.Add(Me.lb_df, 0, 1)
        Me.tp_d.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_d.Location = New System.Drawing.Point(0, 0)
        Me.tp_d.Name = "tp_d"
        Me.tp_d.RowCount = 3
        Me.tp_d.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_d.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_d.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_d.Size = New System.Drawing.Size(255, 69)
        Me.tp_d.TabIndex = 0
        '
        'ts_d
        '
        Me.ts_d.BackColor = System.Drawing.Color.Transparent
        Me.tp_d.SetColumnSpan(Me.ts_d, 3)
        Me.ts_d.Location = New System.Drawing.Point(0, 46)
        Me.ts_d.Name = "ts_d"
        Me.ts_d.Size = New System.Drawing.Size(255, 23)
        Me.ts_d.TabIndex = 16
        Me.ts_d.Text = "ToolStrip1"
        '
        'tb_da
        '
        Me.tp_d.SetColumnSpan(Me.tb_da, 2)
        Me.tb_da.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_da.Location = New System.Drawing.Point(54, 3)
        Me.tb_da.Name = "tb_da"
        Me.tb_da.Size = New System.Drawing.Size(198, 20)
        Me.tb_da.TabIndex = 5
        '
        'lb_da
        '
        Me.lb_da.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_da.Location = New System.Drawing.Point(3, 0)
        Me.lb_da.Name = "lb_da"
        Me.lb_da.Size = New System.Drawing.Size(45, 23)
        Me.lb_da.TabIndex = 4
        Me.lb_da.Text = "da"
        '
        'tb_df
        '
        Me.tp_d.SetColumnSpan(Me.tb_df, 2)
        Me.tb_df.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_df.Location = New System.Drawing.Point(54, 26)
        Me.tb_df.Name = "tb_df"
        Me.tb_df.Size = New System.Drawing.Size(198, 20)
        Me.tb_df.TabIndex = 7
        '
        'lb_df
        '
        Me.lb_df.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_df.Location = New System.Drawing.Point(3, 23)
        Me.lb_df.Name = "lb_df"
        Me.lb_df.Size = New System.Drawing.Size(45, 23)
        Me.lb_df.TabIndex = 6
        Me.lb_df.Text = "df"
        '
        'gb_pr
        '
        Me.gb_pr.Controls.Add(Me.UltraExpandableGroupBoxPanel4)
        Me.gb_pr.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_pr.Expanded = False
        Me.gb_pr.ExpandedSize = New System.Drawing.Size(261, 116)
        Me.gb_pr.Location = New System.Drawing.Point(0, 63)
        Me.gb_pr.Name = "gb_pr"
        Me.gb_pr.Size = New System.Drawing.Size(261, 21)
        Me.gb_pr.TabIndex = 3
        Me.gb_pr.Text = "pr"
        '
        'UltraExpandableGroupBoxPanel4
        '
        Me.UltraExpandableGroupBoxPanel4.Controls.Add(Me.tp_pr)
        Me.UltraExpandableGroupBoxPanel4.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel4.Name = "UltraExpandableGroupBoxPanel4"
        Me.UltraExpandableGroupBoxPanel4.Size = New System.Drawing.Size(255, 94)
        Me.UltraExpandableGroupBoxPanel4.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel4.Visible = False
        '
        'tp_pr
        '
        Me.tp_pr.ColumnCount = 3
        Me.tp_pr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_pr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_pr.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_pr.Controls.Add(Me.ts_pr, 0, 3)
        Me.tp_pr.Controls.Add(Me.tb_rd, 1, 0)
        Me.tp_pr.Controls.Add(Me.lb_rd, 0, 0)
        Me.tp_pr.Controls.Add(Me.tb_rdm, 1, 1)
        Me.tp_pr.Controls.Add(Me.lb_rdm, 0, 1)
        Me.tp_pr.Controls.Add(Me.tb_rma, 1, 2)
        Me.tp_pr.Controls.Add(Me.lb_rma, 0, 2)
        Me.tp_pr.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_pr.Location = New System.Drawing.Point(0, 0)
        Me.tp_pr.Name = "tp_pr"
        Me.tp_pr.RowCount = 4
        Me.tp_pr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_pr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_pr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_pr.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.tp_pr.Size = New System.Drawing.Size(255, 94)
        Me.tp_pr.TabIndex = 0
        '
        'ts_pr
        '
        Me.ts_pr.BackColor = System.Drawing.Color.Transparent
        Me.tp_pr.SetColumnSpan(Me.ts_pr, 3)
        Me.ts_pr.Location = New System.Drawing.Point(0, 69)
        Me.ts_pr.Name = "ts_pr"
        Me.ts_pr.Size = New System.Drawing.Size(255, 25)
        Me.ts_pr.TabIndex = 17
        Me.ts_pr.Text = "ToolStrip1"
        '
        'tb_rd
        '
        Me.tp_pr.SetColumnSpan(Me.tb_rd, 2)
        Me.tb_rd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_rd.Location = New System.Drawing.Point(54, 3)
        Me.tb_rd.Name = "tb_rd"
        Me.tb_rd.Size = New System.Drawing.Size(198, 20)
        Me.tb_rd.TabIndex = 5
        '
        'lb_rd
        '
        Me.lb_rd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_rd.Location = New System.Drawing.Point(3, 0)
        Me.lb_rd.Name = "lb_rd"
        Me.lb_rd.Size = New System.Drawing.Size(45, 23)
        Me.lb_rd.TabIndex = 4
        Me.lb_rd.Text = "rd"
        '
        'tb_rdm
        '
        Me.tp_pr.SetColumnSpan(Me.tb_rdm, 2)
        Me.tb_rdm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_rdm.Location = New System.Drawing.Point(54, 26)
        Me.tb_rdm.Name = "tb_rdm"
        Me.tb_rdm.Size = New System.Drawing.Size(198, 20)
        Me.tb_rdm.TabIndex = 7
        '
        'lb_rdm
        '
        Me.lb_rdm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_rdm.Location = New System.Drawing.Point(3, 23)
        Me.lb_rdm.Name = "lb_rdm"
        Me.lb_rdm.Size = New System.Drawing.Size(45, 23)
        Me.lb_rdm.TabIndex = 6
        Me.lb_rdm.Text = "rdm"
        '
        'tb_rma
        '
        Me.tp_pr.SetColumnSpan(Me.tb_rma, 2)
        Me.tb_rma.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_rma.Location = New System.Drawing.Point(54, 49)
        Me.tb_rma.Name = "tb_rma"
        Me.tb_rma.Size = New System.Drawing.Size(198, 20)
        Me.tb_rma.TabIndex = 7
        '
        'lb_rma
        '
        Me.lb_rma.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_rma.Location = New System.Drawing.Point(3, 46)
        Me.lb_rma.Name = "lb_rma"
        Me.lb_rma.Size = New System.Drawing.Size(45, 23)
        Me.lb_rma.TabIndex = 6
        Me.lb_rma.Text = "rma"
        '
        'gb_pt
        '
        Me.gb_pt.Controls.Add(Me.UltraExpandableGroupBoxPanel3)
        Me.gb_pt.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_pt.Expanded = False
        Me.gb_pt.ExpandedSize = New System.Drawing.Size(261, 91)
        Me.gb_pt.Location = New System.Drawing.Point(0, 42)
        Me.gb_pt.Name = "gb_pt"
        Me.gb_pt.Size = New System.Drawing.Size(261, 21)
        Me.gb_pt.TabIndex = 2
        Me.gb_pt.Text = "pt"
        '
        'UltraExpandableGroupBoxPanel3
        '
        Me.UltraExpandableGroupBoxPanel3.Controls.Add(Me.tp_pt)
        Me.UltraExpandableGroupBoxPanel3.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel3.Name = "UltraExpandableGroupBoxPanel3"
        Me.UltraExpandableGroupBoxPanel3.Size = New System.Drawing.Size(255, 69)
        Me.UltraExpandableGroupBoxPanel3.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel3.Visible = False
        '
        'tp_pt
        '
        Me.tp_pt.ColumnCount = 3
        Me.tp_pt.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_pt.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_pt.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_pt.Controls.Add(Me.ts_pt, 0, 2)
        Me.tp_pt.Controls.Add(Me.tb_zw, 1, 0)
        Me.tp_pt.Controls.Add(Me.lb_zw, 0, 0)
        Me.tp_pt.Controls.Add(Me.tb_w, 1, 1)
        Me.tp_pt.Controls.Add(Me.lb_w, 0, 1)
        Me.tp_pt.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_pt.Location = New System.Drawing.Point(0, 0)
        Me.tp_pt.Name = "tp_pt"
        Me.tp_pt.RowCount = 3
        Me.tp_pt.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_pt.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_pt.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_pt.Size = New System.Drawing.Size(255, 69)
        Me.tp_pt.TabIndex = 0
        '
        'ts_pt
        '
        Me.ts_pt.BackColor = System.Drawing.Color.Transparent
        Me.tp_pt.SetColumnSpan(Me.ts_pt, 3)
        Me.ts_pt.Location = New System.Drawing.Point(0, 46)
        Me.ts_pt.Name = "ts_pt"
        Me.ts_pt.Size = New System.Drawing.Size(255, 23)
        Me.ts_pt.TabIndex = 16
        Me.ts_pt.Text = "ToolStrip1"
        '
        'tb_zw
        '
        Me.tp_pt.SetColumnSpan(Me.tb_zw, 2)
        Me.tb_zw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_zw.Location = New System.Drawing.Point(54, 3)
        Me.tb_zw.Name = "tb_zw"
        Me.tb_zw.Size = New System.Drawing.Size(198, 20)
        Me.tb_zw.TabIndex = 5
        '
        'lb_zw
        '
        Me.lb_zw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_zw.Location = New System.Drawing.Point(3, 0)
        Me.lb_zw.Name = "lb_zw"
        Me.lb_zw.Size = New System.Drawing.Size(45, 23)
        Me.lb_zw.TabIndex = 4
        Me.lb_zw.Text = "zw"
        '
        'tb_w
        '
        Me.tp_pt.SetColumnSpan(Me.tb_w, 2)
        Me.tb_w.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_w.Location = New System.Drawing.Point(54, 26)
        Me.tb_w.Name = "tb_w"
        Me.tb_w.Size = New System.Drawing.Size(198, 20)
        Me.tb_w.TabIndex = 7
        '
        'lb_w
        '
        Me.lb_w.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_w.Location = New System.Drawing.Point(3, 23)
        Me.lb_w.Name = "lb_w"
        Me.lb_w.Size = New System.Drawing.Size(45, 23)
        Me.lb_w.TabIndex = 6
        Me.lb_w.Text = "w"
        '
        'gb_p
        '
        Me.gb_p.Controls.Add(Me.UltraExpandableGroupBoxPanel2)
        Me.gb_p.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_p.Expanded = False
        Me.gb_p.ExpandedSize = New System.Drawing.Size(261, 186)
        Me.gb_p.Location = New System.Drawing.Point(0, 21)
        Me.gb_p.Name = "gb_p"
        Me.gb_p.Size = New System.Drawing.Size(261, 21)
        Me.gb_p.TabIndex = 1
        Me.gb_p.Text = "p"
        '
        'UltraExpandableGroupBoxPanel2
        '
        Me.UltraExpandableGroupBoxPanel2.Controls.Add(Me.tp_p)
        Me.UltraExpandableGroupBoxPanel2.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel2.Name = "UltraExpandableGroupBoxPanel2"
        Me.UltraExpandableGroupBoxPanel2.Size = New System.Drawing.Size(255, 164)
        Me.UltraExpandableGroupBoxPanel2.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel2.Visible = False
        '
        'tp_p
        '
        Me.tp_p.ColumnCount = 3
        Me.tp_p.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_p.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_p.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_p.Controls.Add(Me.ts_p, 0, 6)
        Me.tp_p.Controls.Add(Me.tb_v, 1, 0)
        Me.tp_p.Controls.Add(Me.lb_v, 0, 0)
        Me.tp_p.Controls.Add(Me.tb_x, 1, 1)
        Me.tp_p.Controls.Add(Me.lb_x, 0, 1)
        Me.tp_p.Controls.Add(Me.tb_s, 1, 2)
        Me.tp_p.Controls.Add(Me.lb_s, 0, 2)
        Me.tp_p.Controls.Add(Me.tb_e, 1, 3)
        Me.tp_p.Controls.Add(Me.lb_e, 0, 3)
        Me.tp_p.Controls.Add(Me.tb_sb, 1, 4)
        Me.tp_p.Controls.Add(Me.lb_sb, 0, 4)
        Me.tp_p.Controls.Add(Me.tb_eb, 1, 5)
        Me.tp_p.Controls.Add(Me.lb_eb, 0, 5)
        Me.tp_p.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_p.Location = New System.Drawing.Point(0, 0)
        Me.tp_p.Name = "tp_p"
        Me.tp_p.RowCount = 7
        Me.tp_p.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_p.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_p.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_p.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_p.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_p.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_p.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_p.Size = New System.Drawing.Size(255, 164)
        Me.tp_p.TabIndex = 0
        '
        'ts_p
        '
        Me.ts_p.BackColor = System.Drawing.Color.Transparent
        Me.tp_p.SetColumnSpan(Me.ts_p, 3)
        Me.ts_p.Location = New System.Drawing.Point(0, 138)
        Me.ts_p.Name = "ts_p"
        Me.ts_p.Size = New System.Drawing.Size(255, 25)
        Me.ts_p.TabIndex = 15
        Me.ts_p.Text = "ToolStrip1"
        '
        'tb_v
        '
        Me.tp_p.SetColumnSpan(Me.tb_v, 2)
        Me.tb_v.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_v.Location = New System.Drawing.Point(54, 3)
        Me.tb_v.Name = "tb_v"
        Me.tb_v.Size = New System.Drawing.Size(198, 20)
        Me.tb_v.TabIndex = 4
        '
        'lb_v
        '
        Me.lb_v.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_v.Location = New System.Drawing.Point(3, 0)
        Me.lb_v.Name = "lb_v"
        Me.lb_v.Size = New System.Drawing.Size(45, 23)
        Me.lb_v.TabIndex = 3
        Me.lb_v.Text = "v"
        '
        'tb_x
        '
        Me.tp_p.SetColumnSpan(Me.tb_x, 2)
        Me.tb_x.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_x.Location = New System.Drawing.Point(54, 26)
        Me.tb_x.Name = "tb_x"
        Me.tb_x.Size = New System.Drawing.Size(198, 20)
        Me.tb_x.TabIndex = 6
        '
        'lb_x
        '
        Me.lb_x.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_x.Location = New System.Drawing.Point(3, 23)
        Me.lb_x.Name = "lb_x"
        Me.lb_x.Size = New System.Drawing.Size(45, 23)
        Me.lb_x.TabIndex = 5
        Me.lb_x.Text = "x"
        '
        'tb_s
        '
        Me.tp_p.SetColumnSpan(Me.tb_s, 2)
        Me.tb_s.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_s.Location = New System.Drawing.Point(54, 49)
        Me.tb_s.Name = "tb_s"
        Me.tb_s.Size = New System.Drawing.Size(198, 20)
        Me.tb_s.TabIndex = 8
        '
        'lb_s
        '
        Me.lb_s.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_s.Location = New System.Drawing.Point(3, 46)
        Me.lb_s.Name = "lb_s"
        Me.lb_s.Size = New System.Drawing.Size(45, 23)
        Me.lb_s.TabIndex = 7
        Me.lb_s.Text = "s"
        '
        'tb_e
        '
        Me.tp_p.SetColumnSpan(Me.tb_e, 2)
        Me.tb_e.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_e.Location = New System.Drawing.Point(54, 72)
        Me.tb_e.Name = "tb_e"
        Me.tb_e.Size = New System.Drawing.Size(198, 20)
        Me.tb_e.TabIndex = 10
        '
        'lb_e
        '
        Me.lb_e.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_e.Location = New System.Drawing.Point(3, 69)
        Me.lb_e.Name = "lb_e"
        Me.lb_e.Size = New System.Drawing.Size(45, 23)
        Me.lb_e.TabIndex = 9
        Me.lb_e.Text = "e"
        '
        'tb_sb
        '
        Me.tp_p.SetColumnSpan(Me.tb_sb, 2)
        Me.tb_sb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_sb.Location = New System.Drawing.Point(54, 95)
        Me.tb_sb.Name = "tb_sb"
        Me.tb_sb.Size = New System.Drawing.Size(198, 20)
        Me.tb_sb.TabIndex = 12
        '
        'lb_sb
        '
        Me.lb_sb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_sb.Location = New System.Drawing.Point(3, 92)
        Me.lb_sb.Name = "lb_sb"
        Me.lb_sb.Size = New System.Drawing.Size(45, 23)
        Me.lb_sb.TabIndex = 11
        Me.lb_sb.Text = "sb"
        '
        'tb_eb
        '
        Me.tp_p.SetColumnSpan(Me.tb_eb, 2)
        Me.tb_eb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_eb.Location = New System.Drawing.Point(54, 118)
        Me.tb_eb.Name = "tb_eb"
        Me.tb_eb.Size = New System.Drawing.Size(198, 20)
        Me.tb_eb.TabIndex = 14
        '
        'lb_eb
        '
        Me.lb_eb.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_eb.Location = New System.Drawing.Point(3, 115)
        Me.lb_eb.Name = "lb_eb"
        Me.lb_eb.Size = New System.Drawing.Size(45, 23)
        Me.lb_eb.TabIndex = 13
        Me.lb_eb.Text = "eb"
        '
        'gb_m
        '
        Me.gb_m.Controls.Add(Me.UltraExpandableGroupBoxPanel1)
        Me.gb_m.Dock = System.Windows.Forms.DockStyle.Top
        Me.gb_m.Expanded = False
        Me.gb_m.ExpandedSize = New System.Drawing.Size(261, 184)
        Me.gb_m.Location = New System.Drawing.Point(0, 0)
        Me.gb_m.Name = "gb_m"
        Me.gb_m.Size = New System.Drawing.Size(261, 21)
        Me.gb_m.TabIndex = 0
        Me.gb_m.Text = "m"
        '
        'UltraExpandableGroupBoxPanel1
        '
        Me.UltraExpandableGroupBoxPanel1.Controls.Add(Me.tp_m)
        Me.UltraExpandableGroupBoxPanel1.Location = New System.Drawing.Point(-10000, -10000)
        Me.UltraExpandableGroupBoxPanel1.Name = "UltraExpandableGroupBoxPanel1"
        Me.UltraExpandableGroupBoxPanel1.Size = New System.Drawing.Size(255, 162)
        Me.UltraExpandableGroupBoxPanel1.TabIndex = 0
        Me.UltraExpandableGroupBoxPanel1.Visible = False
        '
        'tp_m
        '
        Me.tp_m.AutoSize = True
        Me.tp_m.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.tp_m.ColumnCount = 3
        Me.tp_m.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 20.0!))
        Me.tp_m.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_m.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 40.0!))
        Me.tp_m.Controls.Add(Me.rb_gte, 1, 0)
        Me.tp_m.Controls.Add(Me.rb_gti, 2, 0)
        Me.tp_m.Controls.Add(Me.lb_m, 0, 1)
        Me.tp_m.Controls.Add(Me.tb_m, 1, 1)
        Me.tp_m.Controls.Add(Me.lb_z, 0, 2)
        Me.tp_m.Controls.Add(Me.tb_z, 1, 2)
        Me.tp_m.Controls.Add(Me.lb_d, 0, 3)
        Me.tp_m.Controls.Add(Me.tb_d, 1, 3)
        Me.tp_m.Controls.Add(Me.lb_a, 0, 4)
        Me.tp_m.Controls.Add(Me.tb_a, 1, 4)
        Me.tp_m.Controls.Add(Me.lb_db, 0, 5)
        Me.tp_m.Controls.Add(Me.tb_db, 1, 5)
        Me.tp_m.Controls.Add(Me.ts_m, 0, 6)
        Me.tp_m.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tp_m.Location = New System.Drawing.Point(0, 0)
        Me.tp_m.Name = "tp_m"
        Me.tp_m.RowCount = 7
        Me.tp_m.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_m.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_m.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_m.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_m.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_m.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_m.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 23.0!))
        Me.tp_m.Size = New System.Drawing.Size(255, 162)
        Me.tp_m.TabIndex = 0
        '
        'rb_gte
        '
        Me.rb_gte.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rb_gte.Location = New System.Drawing.Point(54, 3)
        Me.rb_gte.Name = "rb_gte"
        Me.rb_gte.Size = New System.Drawing.Size(96, 17)
        Me.rb_gte.TabIndex = 0
        Me.rb_gte.TabStop = True
        Me.rb_gte.Text = "gte"
        Me.rb_gte.UseVisualStyleBackColor = True
        '
        'rb_gti
        '
        Me.rb_gti.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rb_gti.Location = New System.Drawing.Point(156, 3)
        Me.rb_gti.Name = "rb_gti"
        Me.rb_gti.Size = New System.Drawing.Size(96, 17)
        Me.rb_gti.TabIndex = 1
        Me.rb_gti.TabStop = True
        Me.rb_gti.Text = "gti"
        Me.rb_gti.UseVisualStyleBackColor = True
        '
        'lb_m
        '
        Me.lb_m.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_m.Location = New System.Drawing.Point(3, 23)
        Me.lb_m.Name = "lb_m"
        Me.lb_m.Size = New System.Drawing.Size(45, 23)
        Me.lb_m.TabIndex = 2
        Me.lb_m.Text = "m"
        '
        'tb_m
        '
        Me.tp_m.SetColumnSpan(Me.tb_m, 2)
        Me.tb_m.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_m.Location = New System.Drawing.Point(54, 26)
        Me.tb_m.Name = "tb_m"
        Me.tb_m.Size = New System.Drawing.Size(198, 20)
        Me.tb_m.TabIndex = 3
        '
        'lb_z
        '
        Me.lb_z.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_z.Location = New System.Drawing.Point(3, 46)
        Me.lb_z.Name = "lb_z"
        Me.lb_z.Size = New System.Drawing.Size(45, 23)
        Me.lb_z.TabIndex = 4
        Me.lb_z.Text = "z"
        '
        'tb_z
        '
        Me.tp_m.SetColumnSpan(Me.tb_z, 2)
        Me.tb_z.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_z.Location = New System.Drawing.Point(54, 49)
        Me.tb_z.Name = "tb_z"
        Me.tb_z.Size = New System.Drawing.Size(198, 20)
        Me.tb_z.TabIndex = 5
        '
        'lb_d
        '
        Me.lb_d.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_d.Location = New System.Drawing.Point(3, 69)
        Me.lb_d.Name = "lb_d"
        Me.lb_d.Size = New System.Drawing.Size(45, 23)
        Me.lb_d.TabIndex = 6
        Me.lb_d.Text = "d"
        '
        'tb_d
        '
        Me.tp_m.SetColumnSpan(Me.tb_d, 2)
        Me.tb_d.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_d.Location = New System.Drawing.Point(54, 72)
        Me.tb_d.Name = "tb_d"
        Me.tb_d.Size = New System.Drawing.Size(198, 20)
        Me.tb_d.TabIndex = 7
        '
        'lb_a
        '
        Me.lb_a.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_a.Location = New System.Drawing.Point(3, 92)
        Me.lb_a.Name = "lb_a"
        Me.lb_a.Size = New System.Drawing.Size(45, 23)
        Me.lb_a.TabIndex = 8
        Me.lb_a.Text = "a"
        '
        'tb_a
        '
        Me.tp_m.SetColumnSpan(Me.tb_a, 2)
        Me.tb_a.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_a.Location = New System.Drawing.Point(54, 95)
        Me.tb_a.Name = "tb_a"
        Me.tb_a.Size = New System.Drawing.Size(198, 20)
        Me.tb_a.TabIndex = 9
        '
        'lb_db
        '
        Me.lb_db.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lb_db.Location = New System.Drawing.Point(3, 115)
        Me.lb_db.Name = "lb_db"
        Me.lb_db.Size = New System.Drawing.Size(45, 23)
        Me.lb_db.TabIndex = 10
        Me.lb_db.Text = "db"
        '
        'tb_db
        '
        Me.tp_m.SetColumnSpan(Me.tb_db, 2)
        Me.tb_db.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tb_db.Location = New System.Drawing.Point(54, 118)
        Me.tb_db.Name = "tb_db"
        Me.tb_db.Size = New System.Drawing.Size(198, 20)
        Me.tb_db.TabIndex = 11
        '
        'ts_m
        '
        Me.ts_m.BackColor = System.Drawing.Color.Transparent
        Me.tp_m.SetColumnSpan(Me.ts_m, 3)
        Me.ts_m.Location = New System.Drawing.Point(0, 138)
        Me.ts_m.Name = "ts_m"
        Me.ts_m.Size = New System.Drawing.Size(255, 24)
        Me.ts_m.TabIndex = 12
        Me.ts_m.Text = "ToolStrip1"
        '
        'm_UltraToolTipManager
        '
        Me.m_UltraToolTipManager.ContainingControl = Me
        '
        'uctrlGear
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ts_g)
        Me.Name = "uctrlGear"
        Me.Size = New System.Drawing.Size(261, 542)
        Me.Panel1.ResumeLayout(False)
        CType(Me.gb_b, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_b.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel10.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel10.PerformLayout()
        Me.tp_b.ResumeLayout(False)
        Me.tp_b.PerformLayout()
        CType(Me.gb_o, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_o.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel9.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel9.PerformLayout()
        Me.tp_o.ResumeLayout(False)
        Me.tp_o.PerformLayout()
        CType(Me.gb_tr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_tr.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel8.ResumeLayout(False)
        Me.tp_tr.ResumeLayout(False)
        Me.tp_tr.PerformLayout()
        CType(Me.gb_tt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_tt.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel7.ResumeLayout(False)
        Me.tp_tt.ResumeLayout(False)
        Me.tp_tt.PerformLayout()
        CType(Me.gb_bc, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_bc.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel6.ResumeLayout(False)
        Me.tp_bc.ResumeLayout(False)
        Me.tp_bc.PerformLayout()
        CType(Me.gb_d, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_d.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel5.ResumeLayout(False)
        Me.tp_d.ResumeLayout(False)
        Me.tp_d.PerformLayout()
        CType(Me.gb_pr, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_pr.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel4.ResumeLayout(False)
        Me.tp_pr.ResumeLayout(False)
        Me.tp_pr.PerformLayout()
        CType(Me.gb_pt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_pt.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel3.ResumeLayout(False)
        Me.tp_pt.ResumeLayout(False)
        Me.tp_pt.PerformLayout()
        CType(Me.gb_p, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_p.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel2.ResumeLayout(False)
        Me.tp_p.ResumeLayout(False)
        Me.tp_p.PerformLayout()
        CType(Me.gb_m, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gb_m.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel1.ResumeLayout(False)
        Me.UltraExpandableGroupBoxPanel1.PerformLayout()
        Me.tp_m.ResumeLayout(False)
        Me.tp_m.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
