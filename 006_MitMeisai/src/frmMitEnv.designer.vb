Partial Class frmMitEnv
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.tabCtl = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.rbTaxOut = New System.Windows.Forms.RadioButton()
        Me.rbTaxIn = New System.Windows.Forms.RadioButton()
        Me.cmbTaxDecimal = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.dudTaxRate = New System.Windows.Forms.DomainUpDown()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbHasuDecimal = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbTanka = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.dudKikakuShiftCount = New System.Windows.Forms.DomainUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.dudShiftCount = New System.Windows.Forms.DomainUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.dudTopLayer = New System.Windows.Forms.DomainUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnResetSpace = New System.Windows.Forms.Button()
        Me.chkSetShiftAuto = New System.Windows.Forms.CheckBox()
        Me.chkKojiYosiki = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.cmbLayNo = New System.Windows.Forms.ComboBox()
        Me.dvNo = New System.Windows.Forms.DataGridView()
        Me.btnRenum = New System.Windows.Forms.Button()
        Me.chkAutoNo = New System.Windows.Forms.CheckBox()
        Me.cmbMeisho = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.cmbGoukeiTaxFmt = New System.Windows.Forms.ComboBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.cmbGoukeiNoTaxFmt = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cmbTaxFmt = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cmbMinus = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.chkMinusKingaku = New System.Windows.Forms.CheckBox()
        Me.chkSameYosiki = New System.Windows.Forms.CheckBox()
        Me.chkFontSetInd = New System.Windows.Forms.CheckBox()
        Me.chkSep = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.cmbFntAlign = New System.Windows.Forms.ComboBox()
        Me.cmbFntStyle = New System.Windows.Forms.ComboBox()
        Me.cmbFntSize = New System.Windows.Forms.ComboBox()
        Me.cmbFntName = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.dvFntMei = New System.Windows.Forms.DataGridView()
        Me.dvFntHyo = New System.Windows.Forms.DataGridView()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.btnMarginReset1 = New System.Windows.Forms.Button()
        Me.dudBM1 = New System.Windows.Forms.DomainUpDown()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.dudRM1 = New System.Windows.Forms.DomainUpDown()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.dudLM1 = New System.Windows.Forms.DomainUpDown()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.dudTM1 = New System.Windows.Forms.DomainUpDown()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.cmbUserInd1 = New System.Windows.Forms.ComboBox()
        Me.lstColor1 = New System.Windows.Forms.ListBox()
        Me.lstHoko1 = New System.Windows.Forms.ListBox()
        Me.lstSize1 = New System.Windows.Forms.ListBox()
        Me.lstHM1 = New System.Windows.Forms.ListBox()
        Me.cmbUser1 = New System.Windows.Forms.ComboBox()
        Me.chkBiko1 = New System.Windows.Forms.CheckBox()
        Me.chkKoji = New System.Windows.Forms.CheckBox()
        Me.rbUser1 = New System.Windows.Forms.RadioButton()
        Me.rbYosi1 = New System.Windows.Forms.RadioButton()
        Me.cmbPageNo1 = New System.Windows.Forms.ComboBox()
        Me.dudRow1 = New System.Windows.Forms.DomainUpDown()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.btnMarginReset2 = New System.Windows.Forms.Button()
        Me.dudBM2 = New System.Windows.Forms.DomainUpDown()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.dudRM2 = New System.Windows.Forms.DomainUpDown()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.dudLM2 = New System.Windows.Forms.DomainUpDown()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.dudTM2 = New System.Windows.Forms.DomainUpDown()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.cmbUserInd2 = New System.Windows.Forms.ComboBox()
        Me.lstColor2 = New System.Windows.Forms.ListBox()
        Me.lstHoko2 = New System.Windows.Forms.ListBox()
        Me.lstSize2 = New System.Windows.Forms.ListBox()
        Me.lstHM2 = New System.Windows.Forms.ListBox()
        Me.cmbUser2 = New System.Windows.Forms.ComboBox()
        Me.chkBiko2 = New System.Windows.Forms.CheckBox()
        Me.rbUser2 = New System.Windows.Forms.RadioButton()
        Me.rbYosi2 = New System.Windows.Forms.RadioButton()
        Me.cmbPageNo2 = New System.Windows.Forms.ComboBox()
        Me.dudRow2 = New System.Windows.Forms.DomainUpDown()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnApply = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.tabCtl.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dvNo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.dvFntMei, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dvFntHyo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox5.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.SuspendLayout()
        '
        'tabCtl
        '
        Me.tabCtl.Controls.Add(Me.TabPage1)
        Me.tabCtl.Controls.Add(Me.TabPage2)
        Me.tabCtl.Controls.Add(Me.TabPage3)
        Me.tabCtl.Controls.Add(Me.TabPage4)
        Me.tabCtl.Controls.Add(Me.TabPage5)
        Me.tabCtl.Location = New System.Drawing.Point(5, 6)
        Me.tabCtl.Name = "tabCtl"
        Me.tabCtl.SelectedIndex = 0
        Me.tabCtl.Size = New System.Drawing.Size(467, 359)
        Me.tabCtl.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.cmbHasuDecimal)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.cmbTanka)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Controls.Add(Me.chkKojiYosiki)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.cmbMeisho)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(459, 334)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "全般"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.rbTaxOut)
        Me.GroupBox3.Controls.Add(Me.rbTaxIn)
        Me.GroupBox3.Controls.Add(Me.cmbTaxDecimal)
        Me.GroupBox3.Controls.Add(Me.Label7)
        Me.GroupBox3.Controls.Add(Me.dudTaxRate)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Location = New System.Drawing.Point(18, 240)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(198, 88)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "項目番号"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(153, 43)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(19, 12)
        Me.Label8.TabIndex = 10
        Me.Label8.Text = "[%]"
        '
        'rbTaxOut
        '
        Me.rbTaxOut.AutoSize = True
        Me.rbTaxOut.Location = New System.Drawing.Point(110, 18)
        Me.rbTaxOut.Name = "rbTaxOut"
        Me.rbTaxOut.Size = New System.Drawing.Size(47, 16)
        Me.rbTaxOut.TabIndex = 9
        Me.rbTaxOut.TabStop = True
        Me.rbTaxOut.Text = "外税"
        Me.rbTaxOut.UseVisualStyleBackColor = True
        '
        'rbTaxIn
        '
        Me.rbTaxIn.AutoSize = True
        Me.rbTaxIn.Location = New System.Drawing.Point(36, 18)
        Me.rbTaxIn.Name = "rbTaxIn"
        Me.rbTaxIn.Size = New System.Drawing.Size(47, 16)
        Me.rbTaxIn.TabIndex = 8
        Me.rbTaxIn.TabStop = True
        Me.rbTaxIn.Text = "内税"
        Me.rbTaxIn.UseVisualStyleBackColor = True
        '
        'cmbTaxDecimal
        '
        Me.cmbTaxDecimal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTaxDecimal.FormattingEnabled = True
        Me.cmbTaxDecimal.Location = New System.Drawing.Point(96, 64)
        Me.cmbTaxDecimal.Name = "cmbTaxDecimal"
        Me.cmbTaxDecimal.Size = New System.Drawing.Size(76, 20)
        Me.cmbTaxDecimal.TabIndex = 7
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(31, 68)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(53, 12)
        Me.Label7.TabIndex = 6
        Me.Label7.Text = "端数処理"
        '
        'dudTaxRate
        '
        Me.dudTaxRate.Location = New System.Drawing.Point(96, 41)
        Me.dudTaxRate.Name = "dudTaxRate"
        Me.dudTaxRate.Size = New System.Drawing.Size(52, 19)
        Me.dudTaxRate.TabIndex = 3
        Me.dudTaxRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(31, 43)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(53, 12)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "消費税率"
        '
        'cmbHasuDecimal
        '
        Me.cmbHasuDecimal.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbHasuDecimal.FormattingEnabled = True
        Me.cmbHasuDecimal.Location = New System.Drawing.Point(329, 296)
        Me.cmbHasuDecimal.Name = "cmbHasuDecimal"
        Me.cmbHasuDecimal.Size = New System.Drawing.Size(91, 20)
        Me.cmbHasuDecimal.TabIndex = 8
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(249, 277)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(123, 12)
        Me.Label6.TabIndex = 7
        Me.Label6.Text = "金額計算時の端数処理"
        '
        'cmbTanka
        '
        Me.cmbTanka.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTanka.FormattingEnabled = True
        Me.cmbTanka.Location = New System.Drawing.Point(329, 249)
        Me.cmbTanka.Name = "cmbTanka"
        Me.cmbTanka.Size = New System.Drawing.Size(91, 20)
        Me.cmbTanka.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(248, 252)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 12)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "規定の単価"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.dudKikakuShiftCount)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.dudShiftCount)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.dudTopLayer)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.btnResetSpace)
        Me.GroupBox2.Controls.Add(Me.chkSetShiftAuto)
        Me.GroupBox2.Location = New System.Drawing.Point(222, 98)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(198, 133)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "階層、シフト関係"
        '
        'dudKikakuShiftCount
        '
        Me.dudKikakuShiftCount.Location = New System.Drawing.Point(117, 107)
        Me.dudKikakuShiftCount.Name = "dudKikakuShiftCount"
        Me.dudKikakuShiftCount.Size = New System.Drawing.Size(75, 19)
        Me.dudKikakuShiftCount.TabIndex = 7
        Me.dudKikakuShiftCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(27, 109)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(71, 12)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "規格のｼﾌﾄ数"
        '
        'dudShiftCount
        '
        Me.dudShiftCount.Location = New System.Drawing.Point(117, 82)
        Me.dudShiftCount.Name = "dudShiftCount"
        Me.dudShiftCount.Size = New System.Drawing.Size(75, 19)
        Me.dudShiftCount.TabIndex = 5
        Me.dudShiftCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(27, 84)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(83, 12)
        Me.Label3.TabIndex = 4
        Me.Label3.Text = "階層毎のｼﾌﾄ数"
        '
        'dudTopLayer
        '
        Me.dudTopLayer.Location = New System.Drawing.Point(116, 57)
        Me.dudTopLayer.Name = "dudTopLayer"
        Me.dudTopLayer.Size = New System.Drawing.Size(75, 19)
        Me.dudTopLayer.TabIndex = 3
        Me.dudTopLayer.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(26, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(75, 12)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "最上位の階層"
        '
        'btnResetSpace
        '
        Me.btnResetSpace.Location = New System.Drawing.Point(127, 26)
        Me.btnResetSpace.Name = "btnResetSpace"
        Me.btnResetSpace.Size = New System.Drawing.Size(65, 23)
        Me.btnResetSpace.TabIndex = 1
        Me.btnResetSpace.Text = "再設定"
        Me.btnResetSpace.UseVisualStyleBackColor = True
        '
        'chkSetShiftAuto
        '
        Me.chkSetShiftAuto.AutoSize = True
        Me.chkSetShiftAuto.Location = New System.Drawing.Point(28, 30)
        Me.chkSetShiftAuto.Name = "chkSetShiftAuto"
        Me.chkSetShiftAuto.Size = New System.Drawing.Size(72, 16)
        Me.chkSetShiftAuto.TabIndex = 0
        Me.chkSetShiftAuto.Text = "自動設定"
        Me.chkSetShiftAuto.UseVisualStyleBackColor = True
        '
        'chkKojiYosiki
        '
        Me.chkKojiYosiki.AutoSize = True
        Me.chkKojiYosiki.Location = New System.Drawing.Point(289, 67)
        Me.chkKojiYosiki.Name = "chkKojiYosiki"
        Me.chkKojiYosiki.Size = New System.Drawing.Size(60, 16)
        Me.chkKojiYosiki.TabIndex = 3
        Me.chkKojiYosiki.Text = "工事用"
        Me.chkKojiYosiki.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbLayNo)
        Me.GroupBox1.Controls.Add(Me.dvNo)
        Me.GroupBox1.Controls.Add(Me.btnRenum)
        Me.GroupBox1.Controls.Add(Me.chkAutoNo)
        Me.GroupBox1.Location = New System.Drawing.Point(18, 40)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(198, 194)
        Me.GroupBox1.TabIndex = 2
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "項目番号"
        '
        'cmbLayNo
        '
        Me.cmbLayNo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLayNo.FormattingEnabled = True
        Me.cmbLayNo.Location = New System.Drawing.Point(72, 15)
        Me.cmbLayNo.Name = "cmbLayNo"
        Me.cmbLayNo.Size = New System.Drawing.Size(49, 20)
        Me.cmbLayNo.TabIndex = 8
        Me.cmbLayNo.Visible = False
        '
        'dvNo
        '
        Me.dvNo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvNo.Location = New System.Drawing.Point(11, 41)
        Me.dvNo.Name = "dvNo"
        Me.dvNo.RowTemplate.Height = 21
        Me.dvNo.Size = New System.Drawing.Size(171, 150)
        Me.dvNo.TabIndex = 2
        '
        'btnRenum
        '
        Me.btnRenum.Location = New System.Drawing.Point(116, 15)
        Me.btnRenum.Name = "btnRenum"
        Me.btnRenum.Size = New System.Drawing.Size(65, 23)
        Me.btnRenum.TabIndex = 1
        Me.btnRenum.Text = "再設定"
        Me.btnRenum.UseVisualStyleBackColor = True
        '
        'chkAutoNo
        '
        Me.chkAutoNo.AutoSize = True
        Me.chkAutoNo.Location = New System.Drawing.Point(11, 19)
        Me.chkAutoNo.Name = "chkAutoNo"
        Me.chkAutoNo.Size = New System.Drawing.Size(72, 16)
        Me.chkAutoNo.TabIndex = 0
        Me.chkAutoNo.Text = "自動設定"
        Me.chkAutoNo.UseVisualStyleBackColor = True
        '
        'cmbMeisho
        '
        Me.cmbMeisho.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMeisho.FormattingEnabled = True
        Me.cmbMeisho.Location = New System.Drawing.Point(128, 14)
        Me.cmbMeisho.Name = "cmbMeisho"
        Me.cmbMeisho.Size = New System.Drawing.Size(273, 20)
        Me.cmbMeisho.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(27, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "名称と規格の配置"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.GroupBox4)
        Me.TabPage2.Controls.Add(Me.cmbMinus)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.chkMinusKingaku)
        Me.TabPage2.Controls.Add(Me.chkSameYosiki)
        Me.TabPage2.Controls.Add(Me.chkFontSetInd)
        Me.TabPage2.Controls.Add(Me.chkSep)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(459, 334)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "印刷"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.cmbGoukeiTaxFmt)
        Me.GroupBox4.Controls.Add(Me.Label13)
        Me.GroupBox4.Controls.Add(Me.cmbGoukeiNoTaxFmt)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.cmbTaxFmt)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Location = New System.Drawing.Point(73, 213)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(306, 94)
        Me.GroupBox4.TabIndex = 10
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "合計金額の印刷ﾌｫｰﾏｯﾄ"
        '
        'cmbGoukeiTaxFmt
        '
        Me.cmbGoukeiTaxFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGoukeiTaxFmt.FormattingEnabled = True
        Me.cmbGoukeiTaxFmt.Location = New System.Drawing.Point(185, 49)
        Me.cmbGoukeiTaxFmt.Name = "cmbGoukeiTaxFmt"
        Me.cmbGoukeiTaxFmt.Size = New System.Drawing.Size(76, 20)
        Me.cmbGoukeiTaxFmt.TabIndex = 11
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(183, 34)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(77, 12)
        Me.Label13.TabIndex = 10
        Me.Label13.Text = "税込合計金額"
        '
        'cmbGoukeiNoTaxFmt
        '
        Me.cmbGoukeiNoTaxFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbGoukeiNoTaxFmt.FormattingEnabled = True
        Me.cmbGoukeiNoTaxFmt.Location = New System.Drawing.Point(103, 49)
        Me.cmbGoukeiNoTaxFmt.Name = "cmbGoukeiNoTaxFmt"
        Me.cmbGoukeiNoTaxFmt.Size = New System.Drawing.Size(76, 20)
        Me.cmbGoukeiNoTaxFmt.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(101, 34)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(77, 12)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "税抜合計金額"
        '
        'cmbTaxFmt
        '
        Me.cmbTaxFmt.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTaxFmt.FormattingEnabled = True
        Me.cmbTaxFmt.Location = New System.Drawing.Point(21, 49)
        Me.cmbTaxFmt.Name = "cmbTaxFmt"
        Me.cmbTaxFmt.Size = New System.Drawing.Size(76, 20)
        Me.cmbTaxFmt.TabIndex = 7
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(19, 34)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(53, 12)
        Me.Label12.TabIndex = 6
        Me.Label12.Text = "消費税額"
        '
        'cmbMinus
        '
        Me.cmbMinus.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMinus.FormattingEnabled = True
        Me.cmbMinus.Location = New System.Drawing.Point(216, 162)
        Me.cmbMinus.Name = "cmbMinus"
        Me.cmbMinus.Size = New System.Drawing.Size(76, 20)
        Me.cmbMinus.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(92, 165)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(105, 12)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "印刷時のﾏｲﾅｽ符号"
        '
        'chkMinusKingaku
        '
        Me.chkMinusKingaku.AutoSize = True
        Me.chkMinusKingaku.Location = New System.Drawing.Point(73, 120)
        Me.chkMinusKingaku.Name = "chkMinusKingaku"
        Me.chkMinusKingaku.Size = New System.Drawing.Size(145, 16)
        Me.chkMinusKingaku.TabIndex = 7
        Me.chkMinusKingaku.Text = "ﾏｲﾅｽ金額を赤字で印刷"
        Me.chkMinusKingaku.UseVisualStyleBackColor = True
        '
        'chkSameYosiki
        '
        Me.chkSameYosiki.AutoSize = True
        Me.chkSameYosiki.Location = New System.Drawing.Point(73, 98)
        Me.chkSameYosiki.Name = "chkSameYosiki"
        Me.chkSameYosiki.Size = New System.Drawing.Size(303, 16)
        Me.chkSameYosiki.TabIndex = 6
        Me.chkSameYosiki.Text = "納品書、請求書、物品受領書に見積書と同じ様式を使用"
        Me.chkSameYosiki.UseVisualStyleBackColor = True
        '
        'chkFontSetInd
        '
        Me.chkFontSetInd.AutoSize = True
        Me.chkFontSetInd.Location = New System.Drawing.Point(73, 76)
        Me.chkFontSetInd.Name = "chkFontSetInd"
        Me.chkFontSetInd.Size = New System.Drawing.Size(226, 16)
        Me.chkFontSetInd.TabIndex = 5
        Me.chkFontSetInd.Text = "見積書毎に専用のﾌｫﾝﾄ設定を有効にする"
        Me.chkFontSetInd.UseVisualStyleBackColor = True
        '
        'chkSep
        '
        Me.chkSep.AutoSize = True
        Me.chkSep.Location = New System.Drawing.Point(73, 54)
        Me.chkSep.Name = "chkSep"
        Me.chkSep.Size = New System.Drawing.Size(272, 16)
        Me.chkSep.TabIndex = 4
        Me.chkSep.Text = "1ﾍﾟｰｼﾞ目と2ﾍﾟｰｼﾞ目以降で別の印刷ﾚｲｱｳﾄを使用"
        Me.chkSep.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.cmbFntAlign)
        Me.TabPage3.Controls.Add(Me.cmbFntStyle)
        Me.TabPage3.Controls.Add(Me.cmbFntSize)
        Me.TabPage3.Controls.Add(Me.cmbFntName)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.Label14)
        Me.TabPage3.Controls.Add(Me.dvFntMei)
        Me.TabPage3.Controls.Add(Me.dvFntHyo)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(459, 334)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "フォント"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'cmbFntAlign
        '
        Me.cmbFntAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFntAlign.FormattingEnabled = True
        Me.cmbFntAlign.Location = New System.Drawing.Point(217, 102)
        Me.cmbFntAlign.Name = "cmbFntAlign"
        Me.cmbFntAlign.Size = New System.Drawing.Size(55, 20)
        Me.cmbFntAlign.TabIndex = 14
        Me.cmbFntAlign.Visible = False
        '
        'cmbFntStyle
        '
        Me.cmbFntStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFntStyle.FormattingEnabled = True
        Me.cmbFntStyle.Location = New System.Drawing.Point(217, 76)
        Me.cmbFntStyle.Name = "cmbFntStyle"
        Me.cmbFntStyle.Size = New System.Drawing.Size(55, 20)
        Me.cmbFntStyle.TabIndex = 13
        Me.cmbFntStyle.Visible = False
        '
        'cmbFntSize
        '
        Me.cmbFntSize.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFntSize.FormattingEnabled = True
        Me.cmbFntSize.Location = New System.Drawing.Point(217, 50)
        Me.cmbFntSize.Name = "cmbFntSize"
        Me.cmbFntSize.Size = New System.Drawing.Size(55, 20)
        Me.cmbFntSize.TabIndex = 12
        Me.cmbFntSize.Visible = False
        '
        'cmbFntName
        '
        Me.cmbFntName.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFntName.FormattingEnabled = True
        Me.cmbFntName.Location = New System.Drawing.Point(217, 24)
        Me.cmbFntName.Name = "cmbFntName"
        Me.cmbFntName.Size = New System.Drawing.Size(55, 20)
        Me.cmbFntName.TabIndex = 11
        Me.cmbFntName.Visible = False
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(308, 9)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(53, 12)
        Me.Label15.TabIndex = 10
        Me.Label15.Text = "明細部分"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(86, 9)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(53, 12)
        Me.Label14.TabIndex = 9
        Me.Label14.Text = "表紙部分"
        '
        'dvFntMei
        '
        Me.dvFntMei.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvFntMei.Location = New System.Drawing.Point(259, 24)
        Me.dvFntMei.Name = "dvFntMei"
        Me.dvFntMei.RowTemplate.Height = 21
        Me.dvFntMei.Size = New System.Drawing.Size(197, 296)
        Me.dvFntMei.TabIndex = 4
        '
        'dvFntHyo
        '
        Me.dvFntHyo.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dvFntHyo.Location = New System.Drawing.Point(3, 24)
        Me.dvFntHyo.Name = "dvFntHyo"
        Me.dvFntHyo.RowTemplate.Height = 21
        Me.dvFntHyo.Size = New System.Drawing.Size(250, 296)
        Me.dvFntHyo.TabIndex = 3
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.GroupBox6)
        Me.TabPage4.Controls.Add(Me.GroupBox5)
        Me.TabPage4.Location = New System.Drawing.Point(4, 21)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(459, 334)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "印刷レイアウト"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.btnMarginReset1)
        Me.GroupBox6.Controls.Add(Me.dudBM1)
        Me.GroupBox6.Controls.Add(Me.Label20)
        Me.GroupBox6.Controls.Add(Me.dudRM1)
        Me.GroupBox6.Controls.Add(Me.Label19)
        Me.GroupBox6.Controls.Add(Me.dudLM1)
        Me.GroupBox6.Controls.Add(Me.Label17)
        Me.GroupBox6.Controls.Add(Me.PictureBox1)
        Me.GroupBox6.Controls.Add(Me.dudTM1)
        Me.GroupBox6.Controls.Add(Me.Label16)
        Me.GroupBox6.Location = New System.Drawing.Point(249, 45)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(192, 244)
        Me.GroupBox6.TabIndex = 11
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "余白設定[単位：mm]"
        '
        'btnMarginReset1
        '
        Me.btnMarginReset1.Location = New System.Drawing.Point(134, 189)
        Me.btnMarginReset1.Name = "btnMarginReset1"
        Me.btnMarginReset1.Size = New System.Drawing.Size(52, 23)
        Me.btnMarginReset1.TabIndex = 11
        Me.btnMarginReset1.Text = "初期値"
        Me.btnMarginReset1.UseVisualStyleBackColor = True
        '
        'dudBM1
        '
        Me.dudBM1.Location = New System.Drawing.Point(76, 193)
        Me.dudBM1.Name = "dudBM1"
        Me.dudBM1.Size = New System.Drawing.Size(43, 19)
        Me.dudBM1.TabIndex = 10
        Me.dudBM1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(53, 195)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(17, 12)
        Me.Label20.TabIndex = 9
        Me.Label20.Text = "下"
        '
        'dudRM1
        '
        Me.dudRM1.Location = New System.Drawing.Point(134, 120)
        Me.dudRM1.Name = "dudRM1"
        Me.dudRM1.Size = New System.Drawing.Size(43, 19)
        Me.dudRM1.TabIndex = 8
        Me.dudRM1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(149, 105)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(17, 12)
        Me.Label19.TabIndex = 7
        Me.Label19.Text = "右"
        '
        'dudLM1
        '
        Me.dudLM1.Location = New System.Drawing.Point(6, 120)
        Me.dudLM1.Name = "dudLM1"
        Me.dudLM1.Size = New System.Drawing.Size(43, 19)
        Me.dudLM1.TabIndex = 6
        Me.dudLM1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(21, 105)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(17, 12)
        Me.Label17.TabIndex = 5
        Me.Label17.Text = "左"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.LightGray
        Me.PictureBox1.Location = New System.Drawing.Point(55, 84)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(73, 98)
        Me.PictureBox1.TabIndex = 4
        Me.PictureBox1.TabStop = False
        '
        'dudTM1
        '
        Me.dudTM1.Location = New System.Drawing.Point(76, 59)
        Me.dudTM1.Name = "dudTM1"
        Me.dudTM1.Size = New System.Drawing.Size(43, 19)
        Me.dudTM1.TabIndex = 3
        Me.dudTM1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(53, 61)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(17, 12)
        Me.Label16.TabIndex = 2
        Me.Label16.Text = "上"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.cmbUserInd1)
        Me.GroupBox5.Controls.Add(Me.lstColor1)
        Me.GroupBox5.Controls.Add(Me.lstHoko1)
        Me.GroupBox5.Controls.Add(Me.lstSize1)
        Me.GroupBox5.Controls.Add(Me.lstHM1)
        Me.GroupBox5.Controls.Add(Me.cmbUser1)
        Me.GroupBox5.Controls.Add(Me.chkBiko1)
        Me.GroupBox5.Controls.Add(Me.chkKoji)
        Me.GroupBox5.Controls.Add(Me.rbUser1)
        Me.GroupBox5.Controls.Add(Me.rbYosi1)
        Me.GroupBox5.Controls.Add(Me.cmbPageNo1)
        Me.GroupBox5.Controls.Add(Me.dudRow1)
        Me.GroupBox5.Controls.Add(Me.Label18)
        Me.GroupBox5.Location = New System.Drawing.Point(10, 45)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(233, 244)
        Me.GroupBox5.TabIndex = 10
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "印刷ﾚｲｱｳﾄの選択"
        '
        'cmbUserInd1
        '
        Me.cmbUserInd1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserInd1.FormattingEnabled = True
        Me.cmbUserInd1.Location = New System.Drawing.Point(179, 189)
        Me.cmbUserInd1.Name = "cmbUserInd1"
        Me.cmbUserInd1.Size = New System.Drawing.Size(45, 20)
        Me.cmbUserInd1.TabIndex = 17
        Me.cmbUserInd1.Visible = False
        '
        'lstColor1
        '
        Me.lstColor1.FormattingEnabled = True
        Me.lstColor1.ItemHeight = 12
        Me.lstColor1.Location = New System.Drawing.Point(187, 50)
        Me.lstColor1.Name = "lstColor1"
        Me.lstColor1.Size = New System.Drawing.Size(37, 112)
        Me.lstColor1.TabIndex = 16
        '
        'lstHoko1
        '
        Me.lstHoko1.FormattingEnabled = True
        Me.lstHoko1.ItemHeight = 12
        Me.lstHoko1.Location = New System.Drawing.Point(144, 50)
        Me.lstHoko1.Name = "lstHoko1"
        Me.lstHoko1.Size = New System.Drawing.Size(37, 40)
        Me.lstHoko1.TabIndex = 15
        '
        'lstSize1
        '
        Me.lstSize1.FormattingEnabled = True
        Me.lstSize1.ItemHeight = 12
        Me.lstSize1.Location = New System.Drawing.Point(101, 50)
        Me.lstSize1.Name = "lstSize1"
        Me.lstSize1.Size = New System.Drawing.Size(37, 40)
        Me.lstSize1.TabIndex = 14
        '
        'lstHM1
        '
        Me.lstHM1.FormattingEnabled = True
        Me.lstHM1.ItemHeight = 12
        Me.lstHM1.Location = New System.Drawing.Point(32, 50)
        Me.lstHM1.Name = "lstHM1"
        Me.lstHM1.Size = New System.Drawing.Size(63, 40)
        Me.lstHM1.TabIndex = 13
        '
        'cmbUser1
        '
        Me.cmbUser1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUser1.FormattingEnabled = True
        Me.cmbUser1.Location = New System.Drawing.Point(20, 218)
        Me.cmbUser1.Name = "cmbUser1"
        Me.cmbUser1.Size = New System.Drawing.Size(204, 20)
        Me.cmbUser1.TabIndex = 12
        '
        'chkBiko1
        '
        Me.chkBiko1.AutoSize = True
        Me.chkBiko1.Location = New System.Drawing.Point(116, 106)
        Me.chkBiko1.Name = "chkBiko1"
        Me.chkBiko1.Size = New System.Drawing.Size(48, 16)
        Me.chkBiko1.TabIndex = 11
        Me.chkBiko1.Text = "備考"
        Me.chkBiko1.UseVisualStyleBackColor = True
        '
        'chkKoji
        '
        Me.chkKoji.AutoSize = True
        Me.chkKoji.Location = New System.Drawing.Point(132, 29)
        Me.chkKoji.Name = "chkKoji"
        Me.chkKoji.Size = New System.Drawing.Size(60, 16)
        Me.chkKoji.TabIndex = 10
        Me.chkKoji.Text = "工事用"
        Me.chkKoji.UseVisualStyleBackColor = True
        '
        'rbUser1
        '
        Me.rbUser1.AutoSize = True
        Me.rbUser1.Location = New System.Drawing.Point(6, 196)
        Me.rbUser1.Name = "rbUser1"
        Me.rbUser1.Size = New System.Drawing.Size(89, 16)
        Me.rbUser1.TabIndex = 9
        Me.rbUser1.TabStop = True
        Me.rbUser1.Text = "作成した様式"
        Me.rbUser1.UseVisualStyleBackColor = True
        '
        'rbYosi1
        '
        Me.rbYosi1.AutoSize = True
        Me.rbYosi1.Location = New System.Drawing.Point(6, 28)
        Me.rbYosi1.Name = "rbYosi1"
        Me.rbYosi1.Size = New System.Drawing.Size(119, 16)
        Me.rbYosi1.TabIndex = 8
        Me.rbYosi1.TabStop = True
        Me.rbYosi1.Text = "用紙ｻｲｽﾞ等の指定"
        Me.rbYosi1.UseVisualStyleBackColor = True
        '
        'cmbPageNo1
        '
        Me.cmbPageNo1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPageNo1.FormattingEnabled = True
        Me.cmbPageNo1.Location = New System.Drawing.Point(32, 128)
        Me.cmbPageNo1.Name = "cmbPageNo1"
        Me.cmbPageNo1.Size = New System.Drawing.Size(149, 20)
        Me.cmbPageNo1.TabIndex = 7
        '
        'dudRow1
        '
        Me.dudRow1.Location = New System.Drawing.Point(67, 105)
        Me.dudRow1.Name = "dudRow1"
        Me.dudRow1.Size = New System.Drawing.Size(43, 19)
        Me.dudRow1.TabIndex = 3
        Me.dudRow1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(32, 107)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(29, 12)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "行数"
        '
        'TabPage5
        '
        Me.TabPage5.Controls.Add(Me.GroupBox7)
        Me.TabPage5.Controls.Add(Me.GroupBox8)
        Me.TabPage5.Location = New System.Drawing.Point(4, 21)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(459, 334)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "２ページ目以降"
        Me.TabPage5.UseVisualStyleBackColor = True
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.btnMarginReset2)
        Me.GroupBox7.Controls.Add(Me.dudBM2)
        Me.GroupBox7.Controls.Add(Me.Label21)
        Me.GroupBox7.Controls.Add(Me.dudRM2)
        Me.GroupBox7.Controls.Add(Me.Label22)
        Me.GroupBox7.Controls.Add(Me.dudLM2)
        Me.GroupBox7.Controls.Add(Me.Label23)
        Me.GroupBox7.Controls.Add(Me.PictureBox2)
        Me.GroupBox7.Controls.Add(Me.dudTM2)
        Me.GroupBox7.Controls.Add(Me.Label24)
        Me.GroupBox7.Location = New System.Drawing.Point(249, 45)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(192, 244)
        Me.GroupBox7.TabIndex = 13
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "余白設定[単位：mm]"
        '
        'btnMarginReset2
        '
        Me.btnMarginReset2.Location = New System.Drawing.Point(134, 189)
        Me.btnMarginReset2.Name = "btnMarginReset2"
        Me.btnMarginReset2.Size = New System.Drawing.Size(52, 23)
        Me.btnMarginReset2.TabIndex = 11
        Me.btnMarginReset2.Text = "初期値"
        Me.btnMarginReset2.UseVisualStyleBackColor = True
        '
        'dudBM2
        '
        Me.dudBM2.Location = New System.Drawing.Point(76, 193)
        Me.dudBM2.Name = "dudBM2"
        Me.dudBM2.Size = New System.Drawing.Size(43, 19)
        Me.dudBM2.TabIndex = 10
        Me.dudBM2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(53, 195)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(17, 12)
        Me.Label21.TabIndex = 9
        Me.Label21.Text = "下"
        '
        'dudRM2
        '
        Me.dudRM2.Location = New System.Drawing.Point(134, 120)
        Me.dudRM2.Name = "dudRM2"
        Me.dudRM2.Size = New System.Drawing.Size(43, 19)
        Me.dudRM2.TabIndex = 8
        Me.dudRM2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(149, 105)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(17, 12)
        Me.Label22.TabIndex = 7
        Me.Label22.Text = "右"
        '
        'dudLM2
        '
        Me.dudLM2.Location = New System.Drawing.Point(6, 120)
        Me.dudLM2.Name = "dudLM2"
        Me.dudLM2.Size = New System.Drawing.Size(43, 19)
        Me.dudLM2.TabIndex = 6
        Me.dudLM2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(21, 105)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(17, 12)
        Me.Label23.TabIndex = 5
        Me.Label23.Text = "左"
        '
        'PictureBox2
        '
        Me.PictureBox2.BackColor = System.Drawing.Color.LightGray
        Me.PictureBox2.Location = New System.Drawing.Point(55, 84)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(73, 98)
        Me.PictureBox2.TabIndex = 4
        Me.PictureBox2.TabStop = False
        '
        'dudTM2
        '
        Me.dudTM2.Location = New System.Drawing.Point(76, 59)
        Me.dudTM2.Name = "dudTM2"
        Me.dudTM2.Size = New System.Drawing.Size(43, 19)
        Me.dudTM2.TabIndex = 3
        Me.dudTM2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(53, 61)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(17, 12)
        Me.Label24.TabIndex = 2
        Me.Label24.Text = "上"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.cmbUserInd2)
        Me.GroupBox8.Controls.Add(Me.lstColor2)
        Me.GroupBox8.Controls.Add(Me.lstHoko2)
        Me.GroupBox8.Controls.Add(Me.lstSize2)
        Me.GroupBox8.Controls.Add(Me.lstHM2)
        Me.GroupBox8.Controls.Add(Me.cmbUser2)
        Me.GroupBox8.Controls.Add(Me.chkBiko2)
        Me.GroupBox8.Controls.Add(Me.rbUser2)
        Me.GroupBox8.Controls.Add(Me.rbYosi2)
        Me.GroupBox8.Controls.Add(Me.cmbPageNo2)
        Me.GroupBox8.Controls.Add(Me.dudRow2)
        Me.GroupBox8.Controls.Add(Me.Label25)
        Me.GroupBox8.Location = New System.Drawing.Point(10, 45)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(233, 244)
        Me.GroupBox8.TabIndex = 12
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "印刷ﾚｲｱｳﾄの選択"
        '
        'cmbUserInd2
        '
        Me.cmbUserInd2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUserInd2.FormattingEnabled = True
        Me.cmbUserInd2.Location = New System.Drawing.Point(179, 191)
        Me.cmbUserInd2.Name = "cmbUserInd2"
        Me.cmbUserInd2.Size = New System.Drawing.Size(45, 20)
        Me.cmbUserInd2.TabIndex = 18
        Me.cmbUserInd2.Visible = False
        '
        'lstColor2
        '
        Me.lstColor2.FormattingEnabled = True
        Me.lstColor2.ItemHeight = 12
        Me.lstColor2.Location = New System.Drawing.Point(187, 50)
        Me.lstColor2.Name = "lstColor2"
        Me.lstColor2.Size = New System.Drawing.Size(37, 112)
        Me.lstColor2.TabIndex = 16
        '
        'lstHoko2
        '
        Me.lstHoko2.FormattingEnabled = True
        Me.lstHoko2.ItemHeight = 12
        Me.lstHoko2.Location = New System.Drawing.Point(144, 50)
        Me.lstHoko2.Name = "lstHoko2"
        Me.lstHoko2.Size = New System.Drawing.Size(37, 40)
        Me.lstHoko2.TabIndex = 15
        '
        'lstSize2
        '
        Me.lstSize2.FormattingEnabled = True
        Me.lstSize2.ItemHeight = 12
        Me.lstSize2.Location = New System.Drawing.Point(101, 50)
        Me.lstSize2.Name = "lstSize2"
        Me.lstSize2.Size = New System.Drawing.Size(37, 40)
        Me.lstSize2.TabIndex = 14
        '
        'lstHM2
        '
        Me.lstHM2.FormattingEnabled = True
        Me.lstHM2.ItemHeight = 12
        Me.lstHM2.Location = New System.Drawing.Point(32, 50)
        Me.lstHM2.Name = "lstHM2"
        Me.lstHM2.Size = New System.Drawing.Size(63, 40)
        Me.lstHM2.TabIndex = 13
        '
        'cmbUser2
        '
        Me.cmbUser2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbUser2.FormattingEnabled = True
        Me.cmbUser2.Location = New System.Drawing.Point(20, 218)
        Me.cmbUser2.Name = "cmbUser2"
        Me.cmbUser2.Size = New System.Drawing.Size(204, 20)
        Me.cmbUser2.TabIndex = 12
        '
        'chkBiko2
        '
        Me.chkBiko2.AutoSize = True
        Me.chkBiko2.Location = New System.Drawing.Point(116, 106)
        Me.chkBiko2.Name = "chkBiko2"
        Me.chkBiko2.Size = New System.Drawing.Size(48, 16)
        Me.chkBiko2.TabIndex = 11
        Me.chkBiko2.Text = "備考"
        Me.chkBiko2.UseVisualStyleBackColor = True
        '
        'rbUser2
        '
        Me.rbUser2.AutoSize = True
        Me.rbUser2.Location = New System.Drawing.Point(6, 196)
        Me.rbUser2.Name = "rbUser2"
        Me.rbUser2.Size = New System.Drawing.Size(89, 16)
        Me.rbUser2.TabIndex = 9
        Me.rbUser2.TabStop = True
        Me.rbUser2.Text = "作成した様式"
        Me.rbUser2.UseVisualStyleBackColor = True
        '
        'rbYosi2
        '
        Me.rbYosi2.AutoSize = True
        Me.rbYosi2.Location = New System.Drawing.Point(6, 28)
        Me.rbYosi2.Name = "rbYosi2"
        Me.rbYosi2.Size = New System.Drawing.Size(119, 16)
        Me.rbYosi2.TabIndex = 8
        Me.rbYosi2.TabStop = True
        Me.rbYosi2.Text = "用紙ｻｲｽﾞ等の指定"
        Me.rbYosi2.UseVisualStyleBackColor = True
        '
        'cmbPageNo2
        '
        Me.cmbPageNo2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPageNo2.FormattingEnabled = True
        Me.cmbPageNo2.Location = New System.Drawing.Point(34, 126)
        Me.cmbPageNo2.Name = "cmbPageNo2"
        Me.cmbPageNo2.Size = New System.Drawing.Size(147, 20)
        Me.cmbPageNo2.TabIndex = 7
        '
        'dudRow2
        '
        Me.dudRow2.Location = New System.Drawing.Point(67, 105)
        Me.dudRow2.Name = "dudRow2"
        Me.dudRow2.Size = New System.Drawing.Size(43, 19)
        Me.dudRow2.TabIndex = 3
        Me.dudRow2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(32, 107)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(29, 12)
        Me.Label25.TabIndex = 2
        Me.Label25.Text = "行数"
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(12, 371)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(83, 23)
        Me.btnHelp.TabIndex = 3
        Me.btnHelp.Text = "ﾍﾙﾌﾟ(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(198, 371)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(83, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK(&O)"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(287, 371)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(83, 23)
        Me.btnCancel.TabIndex = 1
        Me.btnCancel.Text = "ｷｬﾝｾﾙ(&C)"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(376, 371)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(83, 23)
        Me.btnApply.TabIndex = 2
        Me.btnApply.Text = "適用(&A)"
        Me.btnApply.UseVisualStyleBackColor = True
        '
        'frmMitEnv
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(475, 401)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.tabCtl)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMitEnv"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "見積書　設定"
        Me.tabCtl.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dvNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.dvFntMei, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dvFntHyo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
End Class
