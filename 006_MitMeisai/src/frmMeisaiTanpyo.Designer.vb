<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMeisaiTanpyo
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMeisaiTanpyo))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.txtMitBugake = New System.Windows.Forms.TextBox()
        Me.lblGenBugake = New System.Windows.Forms.Label()
        Me.lblMitBugake = New System.Windows.Forms.Label()
        Me.txtGenBugake = New System.Windows.Forms.TextBox()
        Me.txtArari = New System.Windows.Forms.TextBox()
        Me.nudRate = New System.Windows.Forms.NumericUpDown()
        Me.lblRate = New System.Windows.Forms.Label()
        Me.cmbAlign = New System.Windows.Forms.ComboBox()
        Me.cmbCategory = New System.Windows.Forms.ComboBox()
        Me.cmbNebiki = New System.Windows.Forms.ComboBox()
        Me.btnKikakuFont = New System.Windows.Forms.Button()
        Me.txtKikaku = New System.Windows.Forms.TextBox()
        Me.txtMitNum = New System.Windows.Forms.TextBox()
        Me.txtGenKingaku = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtArariRitu = New System.Windows.Forms.TextBox()
        Me.chkHidden = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.txtGenTanka = New System.Windows.Forms.TextBox()
        Me.txtGenNum = New System.Windows.Forms.TextBox()
        Me.btnKingakuFont = New System.Windows.Forms.Button()
        Me.btnTankaFont = New System.Windows.Forms.Button()
        Me.btnNumFont = New System.Windows.Forms.Button()
        Me.btnUnitFont = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.btnBikoFont = New System.Windows.Forms.Button()
        Me.txtBiko = New System.Windows.Forms.TextBox()
        Me.nudTanka = New System.Windows.Forms.NumericUpDown()
        Me.nudNum = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtMitKingaku = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtMitTanka = New System.Windows.Forms.TextBox()
        Me.cmbUnit = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnMeishoFont = New System.Windows.Forms.Button()
        Me.txtMeisho = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.btnRomuAddSetTanka = New System.Windows.Forms.Button()
        Me.txtRomuAddTanka0 = New System.Windows.Forms.TextBox()
        Me.txtRomuAddKingaku1 = New System.Windows.Forms.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtRomuAddBugake1 = New System.Windows.Forms.TextBox()
        Me.txtRomuAddTanka1 = New System.Windows.Forms.TextBox()
        Me.txtRomuAddKingaku0 = New System.Windows.Forms.TextBox()
        Me.txtRomuAddBugake0 = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.btnRomuSetTanka = New System.Windows.Forms.Button()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtRomuTanka0 = New System.Windows.Forms.TextBox()
        Me.txtRomuKingaku1 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtRomuBugake1 = New System.Windows.Forms.TextBox()
        Me.txtRomuTanka1 = New System.Windows.Forms.TextBox()
        Me.txtRomuKingaku0 = New System.Windows.Forms.TextBox()
        Me.txtRomuBugake0 = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtRomuArariRitu = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtRomuArari = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.txtRomuGokei1 = New System.Windows.Forms.TextBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtRomuGokei0 = New System.Windows.Forms.TextBox()
        Me.cmbRomuCat = New System.Windows.Forms.ComboBox()
        Me.cmbTodo = New System.Windows.Forms.ComboBox()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.btnEnd = New System.Windows.Forms.Button()
        Me.btnNext = New System.Windows.Forms.Button()
        Me.btnFirst = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.btnKetaAll = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.nudRate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTanka, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Appearance = System.Windows.Forms.TabAppearance.Buttons
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Location = New System.Drawing.Point(1, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(950, 168)
        Me.TabControl1.SizeMode = System.Windows.Forms.TabSizeMode.Fixed
        Me.TabControl1.TabIndex = 21
        Me.TabControl1.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabPage1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TabPage1.CausesValidation = False
        Me.TabPage1.Controls.Add(Me.txtMitBugake)
        Me.TabPage1.Controls.Add(Me.lblGenBugake)
        Me.TabPage1.Controls.Add(Me.lblMitBugake)
        Me.TabPage1.Controls.Add(Me.txtGenBugake)
        Me.TabPage1.Controls.Add(Me.txtArari)
        Me.TabPage1.Controls.Add(Me.nudRate)
        Me.TabPage1.Controls.Add(Me.lblRate)
        Me.TabPage1.Controls.Add(Me.cmbAlign)
        Me.TabPage1.Controls.Add(Me.cmbCategory)
        Me.TabPage1.Controls.Add(Me.cmbNebiki)
        Me.TabPage1.Controls.Add(Me.btnKikakuFont)
        Me.TabPage1.Controls.Add(Me.txtKikaku)
        Me.TabPage1.Controls.Add(Me.txtMitNum)
        Me.TabPage1.Controls.Add(Me.txtGenKingaku)
        Me.TabPage1.Controls.Add(Me.Label16)
        Me.TabPage1.Controls.Add(Me.txtArariRitu)
        Me.TabPage1.Controls.Add(Me.chkHidden)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label12)
        Me.TabPage1.Controls.Add(Me.Label11)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.txtGenTanka)
        Me.TabPage1.Controls.Add(Me.txtGenNum)
        Me.TabPage1.Controls.Add(Me.btnKingakuFont)
        Me.TabPage1.Controls.Add(Me.btnTankaFont)
        Me.TabPage1.Controls.Add(Me.btnNumFont)
        Me.TabPage1.Controls.Add(Me.btnUnitFont)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.btnBikoFont)
        Me.TabPage1.Controls.Add(Me.txtBiko)
        Me.TabPage1.Controls.Add(Me.nudTanka)
        Me.TabPage1.Controls.Add(Me.nudNum)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.txtMitKingaku)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtMitTanka)
        Me.TabPage1.Controls.Add(Me.cmbUnit)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.btnMeishoFont)
        Me.TabPage1.Controls.Add(Me.txtMeisho)
        Me.TabPage1.Controls.Add(Me.Label15)
        Me.TabPage1.Location = New System.Drawing.Point(4, 24)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(942, 140)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "通常明細・表記"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'txtMitBugake
        '
        Me.txtMitBugake.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtMitBugake.Location = New System.Drawing.Point(872, 64)
        Me.txtMitBugake.Name = "txtMitBugake"
        Me.txtMitBugake.Size = New System.Drawing.Size(60, 19)
        Me.txtMitBugake.TabIndex = 8
        Me.txtMitBugake.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblGenBugake
        '
        Me.lblGenBugake.AutoSize = True
        Me.lblGenBugake.Location = New System.Drawing.Point(813, 87)
        Me.lblGenBugake.Name = "lblGenBugake"
        Me.lblGenBugake.Size = New System.Drawing.Size(53, 12)
        Me.lblGenBugake.TabIndex = 63
        Me.lblGenBugake.Text = "原価歩掛"
        '
        'lblMitBugake
        '
        Me.lblMitBugake.AutoSize = True
        Me.lblMitBugake.Location = New System.Drawing.Point(813, 69)
        Me.lblMitBugake.Name = "lblMitBugake"
        Me.lblMitBugake.Size = New System.Drawing.Size(53, 12)
        Me.lblMitBugake.TabIndex = 62
        Me.lblMitBugake.Text = "見積歩掛"
        '
        'txtGenBugake
        '
        Me.txtGenBugake.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtGenBugake.Location = New System.Drawing.Point(872, 84)
        Me.txtGenBugake.Name = "txtGenBugake"
        Me.txtGenBugake.Size = New System.Drawing.Size(60, 19)
        Me.txtGenBugake.TabIndex = 9
        Me.txtGenBugake.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtArari
        '
        Me.txtArari.Enabled = False
        Me.txtArari.Location = New System.Drawing.Point(613, 64)
        Me.txtArari.Name = "txtArari"
        Me.txtArari.Size = New System.Drawing.Size(86, 19)
        Me.txtArari.TabIndex = 56
        Me.txtArari.TabStop = False
        Me.txtArari.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudRate
        '
        Me.nudRate.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nudRate.Location = New System.Drawing.Point(432, 112)
        Me.nudRate.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.nudRate.Name = "nudRate"
        Me.nudRate.Size = New System.Drawing.Size(48, 19)
        Me.nudRate.TabIndex = 59
        Me.nudRate.TabStop = False
        Me.nudRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblRate
        '
        Me.lblRate.AutoSize = True
        Me.lblRate.Location = New System.Drawing.Point(386, 115)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.Size = New System.Drawing.Size(43, 12)
        Me.lblRate.TabIndex = 58
        Me.lblRate.Text = "割合[%]"
        '
        'cmbAlign
        '
        Me.cmbAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAlign.FormattingEnabled = True
        Me.cmbAlign.Location = New System.Drawing.Point(32, 112)
        Me.cmbAlign.Name = "cmbAlign"
        Me.cmbAlign.Size = New System.Drawing.Size(81, 20)
        Me.cmbAlign.TabIndex = 47
        Me.cmbAlign.TabStop = False
        '
        'cmbCategory
        '
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.Enabled = False
        Me.cmbCategory.FormattingEnabled = True
        Me.cmbCategory.Location = New System.Drawing.Point(154, 112)
        Me.cmbCategory.Name = "cmbCategory"
        Me.cmbCategory.Size = New System.Drawing.Size(81, 20)
        Me.cmbCategory.TabIndex = 49
        Me.cmbCategory.TabStop = False
        '
        'cmbNebiki
        '
        Me.cmbNebiki.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNebiki.FormattingEnabled = True
        Me.cmbNebiki.Location = New System.Drawing.Point(276, 112)
        Me.cmbNebiki.Name = "cmbNebiki"
        Me.cmbNebiki.Size = New System.Drawing.Size(104, 20)
        Me.cmbNebiki.TabIndex = 51
        Me.cmbNebiki.TabStop = False
        '
        'btnKikakuFont
        '
        Me.btnKikakuFont.Location = New System.Drawing.Point(343, 64)
        Me.btnKikakuFont.Name = "btnKikakuFont"
        Me.btnKikakuFont.Size = New System.Drawing.Size(20, 22)
        Me.btnKikakuFont.TabIndex = 15
        Me.btnKikakuFont.TabStop = False
        Me.btnKikakuFont.Text = "F"
        Me.btnKikakuFont.UseVisualStyleBackColor = True
        '
        'txtKikaku
        '
        Me.txtKikaku.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKikaku.Location = New System.Drawing.Point(32, 64)
        Me.txtKikaku.Multiline = True
        Me.txtKikaku.Name = "txtKikaku"
        Me.txtKikaku.Size = New System.Drawing.Size(315, 42)
        Me.txtKikaku.TabIndex = 1
        '
        'txtMitNum
        '
        Me.txtMitNum.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtMitNum.Location = New System.Drawing.Point(465, 24)
        Me.txtMitNum.Name = "txtMitNum"
        Me.txtMitNum.Size = New System.Drawing.Size(60, 19)
        Me.txtMitNum.TabIndex = 3
        Me.txtMitNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGenKingaku
        '
        Me.txtGenKingaku.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtGenKingaku.Location = New System.Drawing.Point(613, 44)
        Me.txtGenKingaku.Name = "txtGenKingaku"
        Me.txtGenKingaku.Size = New System.Drawing.Size(86, 19)
        Me.txtGenKingaku.TabIndex = 8
        Me.txtGenKingaku.TabStop = False
        Me.txtGenKingaku.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(585, 67)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(29, 12)
        Me.Label16.TabIndex = 57
        Me.Label16.Text = "粗利"
        '
        'txtArariRitu
        '
        Me.txtArariRitu.Enabled = False
        Me.txtArariRitu.Location = New System.Drawing.Point(755, 64)
        Me.txtArariRitu.Name = "txtArariRitu"
        Me.txtArariRitu.Size = New System.Drawing.Size(47, 19)
        Me.txtArariRitu.TabIndex = 54
        Me.txtArariRitu.TabStop = False
        Me.txtArariRitu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'chkHidden
        '
        Me.chkHidden.AutoSize = True
        Me.chkHidden.Location = New System.Drawing.Point(613, 114)
        Me.chkHidden.Name = "chkHidden"
        Me.chkHidden.Size = New System.Drawing.Size(127, 16)
        Me.chkHidden.TabIndex = 53
        Me.chkHidden.TabStop = False
        Me.chkHidden.Text = "明細として印刷しない"
        Me.chkHidden.UseVisualStyleBackColor = True
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(250, 115)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(29, 12)
        Me.Label14.TabIndex = 52
        Me.Label14.Text = "値引"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(128, 115)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(29, 12)
        Me.Label13.TabIndex = 50
        Me.Label13.Text = "種別"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(1, 115)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(29, 12)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "配置"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(430, 47)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(29, 12)
        Me.Label11.TabIndex = 46
        Me.Label11.Text = "原価"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(430, 28)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(29, 12)
        Me.Label10.TabIndex = 45
        Me.Label10.Text = "見積"
        '
        'txtGenTanka
        '
        Me.txtGenTanka.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtGenTanka.Location = New System.Drawing.Point(531, 43)
        Me.txtGenTanka.Name = "txtGenTanka"
        Me.txtGenTanka.Size = New System.Drawing.Size(76, 19)
        Me.txtGenTanka.TabIndex = 6
        Me.txtGenTanka.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtGenNum
        '
        Me.txtGenNum.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtGenNum.Location = New System.Drawing.Point(465, 44)
        Me.txtGenNum.Name = "txtGenNum"
        Me.txtGenNum.Size = New System.Drawing.Size(60, 19)
        Me.txtGenNum.TabIndex = 4
        Me.txtGenNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'btnKingakuFont
        '
        Me.btnKingakuFont.Location = New System.Drawing.Point(679, 1)
        Me.btnKingakuFont.Name = "btnKingakuFont"
        Me.btnKingakuFont.Size = New System.Drawing.Size(20, 22)
        Me.btnKingakuFont.TabIndex = 42
        Me.btnKingakuFont.TabStop = False
        Me.btnKingakuFont.Text = "F"
        Me.btnKingakuFont.UseVisualStyleBackColor = True
        '
        'btnTankaFont
        '
        Me.btnTankaFont.Location = New System.Drawing.Point(587, 1)
        Me.btnTankaFont.Name = "btnTankaFont"
        Me.btnTankaFont.Size = New System.Drawing.Size(20, 22)
        Me.btnTankaFont.TabIndex = 41
        Me.btnTankaFont.TabStop = False
        Me.btnTankaFont.Text = "F"
        Me.btnTankaFont.UseVisualStyleBackColor = True
        '
        'btnNumFont
        '
        Me.btnNumFont.Location = New System.Drawing.Point(505, 3)
        Me.btnNumFont.Name = "btnNumFont"
        Me.btnNumFont.Size = New System.Drawing.Size(20, 22)
        Me.btnNumFont.TabIndex = 40
        Me.btnNumFont.TabStop = False
        Me.btnNumFont.Text = "F"
        Me.btnNumFont.UseVisualStyleBackColor = True
        '
        'btnUnitFont
        '
        Me.btnUnitFont.Location = New System.Drawing.Point(403, 3)
        Me.btnUnitFont.Name = "btnUnitFont"
        Me.btnUnitFont.Size = New System.Drawing.Size(20, 22)
        Me.btnUnitFont.TabIndex = 39
        Me.btnUnitFont.TabStop = False
        Me.btnUnitFont.Text = "F"
        Me.btnUnitFont.UseVisualStyleBackColor = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(703, 7)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(29, 12)
        Me.Label8.TabIndex = 38
        Me.Label8.Text = "備考"
        '
        'btnBikoFont
        '
        Me.btnBikoFont.Location = New System.Drawing.Point(912, 2)
        Me.btnBikoFont.Name = "btnBikoFont"
        Me.btnBikoFont.Size = New System.Drawing.Size(20, 22)
        Me.btnBikoFont.TabIndex = 37
        Me.btnBikoFont.TabStop = False
        Me.btnBikoFont.Text = "F"
        Me.btnBikoFont.UseVisualStyleBackColor = True
        '
        'txtBiko
        '
        Me.txtBiko.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtBiko.Location = New System.Drawing.Point(705, 22)
        Me.txtBiko.Multiline = True
        Me.txtBiko.Name = "txtBiko"
        Me.txtBiko.Size = New System.Drawing.Size(227, 41)
        Me.txtBiko.TabIndex = 7
        '
        'nudTanka
        '
        Me.nudTanka.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nudTanka.Location = New System.Drawing.Point(533, 64)
        Me.nudTanka.Name = "nudTanka"
        Me.nudTanka.Size = New System.Drawing.Size(48, 19)
        Me.nudTanka.TabIndex = 35
        Me.nudTanka.TabStop = False
        Me.nudTanka.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'nudNum
        '
        Me.nudNum.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.nudNum.Location = New System.Drawing.Point(477, 64)
        Me.nudNum.Name = "nudNum"
        Me.nudNum.Size = New System.Drawing.Size(48, 19)
        Me.nudNum.TabIndex = 34
        Me.nudNum.TabStop = False
        Me.nudNum.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(382, 71)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(89, 12)
        Me.Label7.TabIndex = 33
        Me.Label7.Text = "小数点以下桁数"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(372, 9)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(29, 12)
        Me.Label6.TabIndex = 32
        Me.Label6.Text = "単位"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(634, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(29, 12)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "金額"
        '
        'txtMitKingaku
        '
        Me.txtMitKingaku.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtMitKingaku.Location = New System.Drawing.Point(613, 23)
        Me.txtMitKingaku.Name = "txtMitKingaku"
        Me.txtMitKingaku.Size = New System.Drawing.Size(86, 19)
        Me.txtMitKingaku.TabIndex = 7
        Me.txtMitKingaku.TabStop = False
        Me.txtMitKingaku.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(552, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(29, 12)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "単価"
        '
        'txtMitTanka
        '
        Me.txtMitTanka.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtMitTanka.Location = New System.Drawing.Point(531, 23)
        Me.txtMitTanka.Name = "txtMitTanka"
        Me.txtMitTanka.Size = New System.Drawing.Size(76, 19)
        Me.txtMitTanka.TabIndex = 5
        Me.txtMitTanka.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbUnit
        '
        Me.cmbUnit.FormattingEnabled = True
        Me.cmbUnit.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cmbUnit.Location = New System.Drawing.Point(372, 23)
        Me.cmbUnit.Name = "cmbUnit"
        Me.cmbUnit.Size = New System.Drawing.Size(52, 20)
        Me.cmbUnit.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(470, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "数量"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(1, 84)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(29, 12)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "仕様"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(1, 64)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "規格"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(29, 12)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "名称"
        '
        'btnMeishoFont
        '
        Me.btnMeishoFont.Location = New System.Drawing.Point(343, 20)
        Me.btnMeishoFont.Name = "btnMeishoFont"
        Me.btnMeishoFont.Size = New System.Drawing.Size(20, 22)
        Me.btnMeishoFont.TabIndex = 12
        Me.btnMeishoFont.TabStop = False
        Me.btnMeishoFont.Text = "F"
        Me.btnMeishoFont.UseVisualStyleBackColor = True
        '
        'txtMeisho
        '
        Me.txtMeisho.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtMeisho.Location = New System.Drawing.Point(32, 20)
        Me.txtMeisho.Multiline = True
        Me.txtMeisho.Name = "txtMeisho"
        Me.txtMeisho.Size = New System.Drawing.Size(315, 43)
        Me.txtMeisho.TabIndex = 0
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Location = New System.Drawing.Point(703, 67)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(55, 12)
        Me.Label15.TabIndex = 55
        Me.Label15.Text = "粗利率[%]"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.TabPage2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.TabPage2.Controls.Add(Me.Panel3)
        Me.TabPage2.Controls.Add(Me.Panel1)
        Me.TabPage2.Controls.Add(Me.Label27)
        Me.TabPage2.Controls.Add(Me.Label26)
        Me.TabPage2.Controls.Add(Me.Label25)
        Me.TabPage2.Controls.Add(Me.txtRomuArariRitu)
        Me.TabPage2.Controls.Add(Me.Label24)
        Me.TabPage2.Controls.Add(Me.txtRomuArari)
        Me.TabPage2.Controls.Add(Me.Label23)
        Me.TabPage2.Controls.Add(Me.txtRomuGokei1)
        Me.TabPage2.Controls.Add(Me.Label21)
        Me.TabPage2.Controls.Add(Me.Label22)
        Me.TabPage2.Controls.Add(Me.txtRomuGokei0)
        Me.TabPage2.Controls.Add(Me.cmbRomuCat)
        Me.TabPage2.Controls.Add(Me.cmbTodo)
        Me.TabPage2.Location = New System.Drawing.Point(4, 24)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(942, 140)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "労務費"
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Controls.Add(Me.Label32)
        Me.Panel3.Controls.Add(Me.btnRomuAddSetTanka)
        Me.Panel3.Controls.Add(Me.txtRomuAddTanka0)
        Me.Panel3.Controls.Add(Me.txtRomuAddKingaku1)
        Me.Panel3.Controls.Add(Me.Label33)
        Me.Panel3.Controls.Add(Me.Label34)
        Me.Panel3.Controls.Add(Me.txtRomuAddBugake1)
        Me.Panel3.Controls.Add(Me.txtRomuAddTanka1)
        Me.Panel3.Controls.Add(Me.txtRomuAddKingaku0)
        Me.Panel3.Controls.Add(Me.txtRomuAddBugake0)
        Me.Panel3.Location = New System.Drawing.Point(218, 77)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(418, 58)
        Me.Panel3.TabIndex = 84
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(26, 7)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(53, 12)
        Me.Label32.TabIndex = 82
        Me.Label32.Text = "【追加分】"
        '
        'btnRomuAddSetTanka
        '
        Me.btnRomuAddSetTanka.Location = New System.Drawing.Point(28, 29)
        Me.btnRomuAddSetTanka.Name = "btnRomuAddSetTanka"
        Me.btnRomuAddSetTanka.Size = New System.Drawing.Size(66, 24)
        Me.btnRomuAddSetTanka.TabIndex = 81
        Me.btnRomuAddSetTanka.TabStop = False
        Me.btnRomuAddSetTanka.Text = "単価設定"
        Me.btnRomuAddSetTanka.UseVisualStyleBackColor = True
        '
        'txtRomuAddTanka0
        '
        Me.txtRomuAddTanka0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuAddTanka0.Location = New System.Drawing.Point(144, 12)
        Me.txtRomuAddTanka0.Name = "txtRomuAddTanka0"
        Me.txtRomuAddTanka0.Size = New System.Drawing.Size(71, 19)
        Me.txtRomuAddTanka0.TabIndex = 12
        Me.txtRomuAddTanka0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRomuAddKingaku1
        '
        Me.txtRomuAddKingaku1.Enabled = False
        Me.txtRomuAddKingaku1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuAddKingaku1.Location = New System.Drawing.Point(283, 33)
        Me.txtRomuAddKingaku1.Name = "txtRomuAddKingaku1"
        Me.txtRomuAddKingaku1.Size = New System.Drawing.Size(86, 19)
        Me.txtRomuAddKingaku1.TabIndex = 78
        Me.txtRomuAddKingaku1.TabStop = False
        Me.txtRomuAddKingaku1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(109, 35)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(29, 12)
        Me.Label33.TabIndex = 80
        Me.Label33.Text = "原価"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(109, 16)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(29, 12)
        Me.Label34.TabIndex = 79
        Me.Label34.Text = "見積"
        '
        'txtRomuAddBugake1
        '
        Me.txtRomuAddBugake1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuAddBugake1.Location = New System.Drawing.Point(221, 32)
        Me.txtRomuAddBugake1.Name = "txtRomuAddBugake1"
        Me.txtRomuAddBugake1.Size = New System.Drawing.Size(56, 19)
        Me.txtRomuAddBugake1.TabIndex = 15
        Me.txtRomuAddBugake1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRomuAddTanka1
        '
        Me.txtRomuAddTanka1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuAddTanka1.Location = New System.Drawing.Point(144, 32)
        Me.txtRomuAddTanka1.Name = "txtRomuAddTanka1"
        Me.txtRomuAddTanka1.Size = New System.Drawing.Size(71, 19)
        Me.txtRomuAddTanka1.TabIndex = 13
        Me.txtRomuAddTanka1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRomuAddKingaku0
        '
        Me.txtRomuAddKingaku0.Enabled = False
        Me.txtRomuAddKingaku0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuAddKingaku0.Location = New System.Drawing.Point(283, 12)
        Me.txtRomuAddKingaku0.Name = "txtRomuAddKingaku0"
        Me.txtRomuAddKingaku0.Size = New System.Drawing.Size(86, 19)
        Me.txtRomuAddKingaku0.TabIndex = 77
        Me.txtRomuAddKingaku0.TabStop = False
        Me.txtRomuAddKingaku0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRomuAddBugake0
        '
        Me.txtRomuAddBugake0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuAddBugake0.Location = New System.Drawing.Point(221, 12)
        Me.txtRomuAddBugake0.Name = "txtRomuAddBugake0"
        Me.txtRomuAddBugake0.Size = New System.Drawing.Size(56, 19)
        Me.txtRomuAddBugake0.TabIndex = 14
        Me.txtRomuAddBugake0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Panel1
        '
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Label30)
        Me.Panel1.Controls.Add(Me.btnRomuSetTanka)
        Me.Panel1.Controls.Add(Me.Label31)
        Me.Panel1.Controls.Add(Me.Label28)
        Me.Panel1.Controls.Add(Me.Label29)
        Me.Panel1.Controls.Add(Me.txtRomuTanka0)
        Me.Panel1.Controls.Add(Me.txtRomuKingaku1)
        Me.Panel1.Controls.Add(Me.Label19)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.txtRomuBugake1)
        Me.Panel1.Controls.Add(Me.txtRomuTanka1)
        Me.Panel1.Controls.Add(Me.txtRomuKingaku0)
        Me.Panel1.Controls.Add(Me.txtRomuBugake0)
        Me.Panel1.Location = New System.Drawing.Point(218, 8)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(418, 74)
        Me.Panel1.TabIndex = 83
        '
        'Panel2
        '
        Me.Panel2.Location = New System.Drawing.Point(1, 67)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(417, 49)
        Me.Panel2.TabIndex = 73
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(27, 11)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(53, 12)
        Me.Label30.TabIndex = 72
        Me.Label30.Text = "【累計分】"
        '
        'btnRomuSetTanka
        '
        Me.btnRomuSetTanka.Location = New System.Drawing.Point(29, 33)
        Me.btnRomuSetTanka.Name = "btnRomuSetTanka"
        Me.btnRomuSetTanka.Size = New System.Drawing.Size(66, 24)
        Me.btnRomuSetTanka.TabIndex = 71
        Me.btnRomuSetTanka.TabStop = False
        Me.btnRomuSetTanka.Text = "単価設定"
        Me.btnRomuSetTanka.UseVisualStyleBackColor = True
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(292, 11)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(29, 12)
        Me.Label31.TabIndex = 70
        Me.Label31.Text = "金額"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(220, 11)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(29, 12)
        Me.Label28.TabIndex = 69
        Me.Label28.Text = "歩掛"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(153, 11)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(29, 12)
        Me.Label29.TabIndex = 68
        Me.Label29.Text = "単価"
        '
        'txtRomuTanka0
        '
        Me.txtRomuTanka0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuTanka0.Location = New System.Drawing.Point(145, 26)
        Me.txtRomuTanka0.Name = "txtRomuTanka0"
        Me.txtRomuTanka0.Size = New System.Drawing.Size(71, 19)
        Me.txtRomuTanka0.TabIndex = 10
        Me.txtRomuTanka0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRomuKingaku1
        '
        Me.txtRomuKingaku1.Enabled = False
        Me.txtRomuKingaku1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuKingaku1.Location = New System.Drawing.Point(284, 47)
        Me.txtRomuKingaku1.Name = "txtRomuKingaku1"
        Me.txtRomuKingaku1.Size = New System.Drawing.Size(86, 19)
        Me.txtRomuKingaku1.TabIndex = 52
        Me.txtRomuKingaku1.TabStop = False
        Me.txtRomuKingaku1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(110, 49)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(29, 12)
        Me.Label19.TabIndex = 54
        Me.Label19.Text = "原価"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(110, 30)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(29, 12)
        Me.Label20.TabIndex = 53
        Me.Label20.Text = "見積"
        '
        'txtRomuBugake1
        '
        Me.txtRomuBugake1.Enabled = False
        Me.txtRomuBugake1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuBugake1.Location = New System.Drawing.Point(222, 46)
        Me.txtRomuBugake1.Name = "txtRomuBugake1"
        Me.txtRomuBugake1.Size = New System.Drawing.Size(56, 19)
        Me.txtRomuBugake1.TabIndex = 50
        Me.txtRomuBugake1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRomuTanka1
        '
        Me.txtRomuTanka1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuTanka1.Location = New System.Drawing.Point(145, 46)
        Me.txtRomuTanka1.Name = "txtRomuTanka1"
        Me.txtRomuTanka1.Size = New System.Drawing.Size(71, 19)
        Me.txtRomuTanka1.TabIndex = 11
        Me.txtRomuTanka1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRomuKingaku0
        '
        Me.txtRomuKingaku0.Enabled = False
        Me.txtRomuKingaku0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuKingaku0.Location = New System.Drawing.Point(284, 26)
        Me.txtRomuKingaku0.Name = "txtRomuKingaku0"
        Me.txtRomuKingaku0.Size = New System.Drawing.Size(86, 19)
        Me.txtRomuKingaku0.TabIndex = 51
        Me.txtRomuKingaku0.TabStop = False
        Me.txtRomuKingaku0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'txtRomuBugake0
        '
        Me.txtRomuBugake0.Enabled = False
        Me.txtRomuBugake0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuBugake0.Location = New System.Drawing.Point(222, 26)
        Me.txtRomuBugake0.Name = "txtRomuBugake0"
        Me.txtRomuBugake0.Size = New System.Drawing.Size(56, 19)
        Me.txtRomuBugake0.TabIndex = 49
        Me.txtRomuBugake0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(29, 79)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(29, 12)
        Me.Label27.TabIndex = 67
        Me.Label27.Text = "職種"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(19, 54)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(53, 12)
        Me.Label26.TabIndex = 66
        Me.Label26.Text = "都道府県"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(29, 19)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(53, 12)
        Me.Label25.TabIndex = 65
        Me.Label25.Text = "労務単価"
        '
        'txtRomuArariRitu
        '
        Me.txtRomuArariRitu.Enabled = False
        Me.txtRomuArariRitu.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuArariRitu.Location = New System.Drawing.Point(863, 82)
        Me.txtRomuArariRitu.Name = "txtRomuArariRitu"
        Me.txtRomuArariRitu.Size = New System.Drawing.Size(64, 19)
        Me.txtRomuArariRitu.TabIndex = 63
        Me.txtRomuArariRitu.TabStop = False
        Me.txtRomuArariRitu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(808, 85)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(55, 12)
        Me.Label24.TabIndex = 64
        Me.Label24.Text = "粗利率[%]"
        '
        'txtRomuArari
        '
        Me.txtRomuArari.Enabled = False
        Me.txtRomuArari.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuArari.Location = New System.Drawing.Point(711, 82)
        Me.txtRomuArari.Name = "txtRomuArari"
        Me.txtRomuArari.Size = New System.Drawing.Size(86, 19)
        Me.txtRomuArari.TabIndex = 61
        Me.txtRomuArari.TabStop = False
        Me.txtRomuArari.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(666, 85)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(29, 12)
        Me.Label23.TabIndex = 62
        Me.Label23.Text = "粗利"
        '
        'txtRomuGokei1
        '
        Me.txtRomuGokei1.Enabled = False
        Me.txtRomuGokei1.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuGokei1.Location = New System.Drawing.Point(711, 57)
        Me.txtRomuGokei1.Name = "txtRomuGokei1"
        Me.txtRomuGokei1.Size = New System.Drawing.Size(86, 19)
        Me.txtRomuGokei1.TabIndex = 58
        Me.txtRomuGokei1.TabStop = False
        Me.txtRomuGokei1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(650, 60)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(53, 12)
        Me.Label21.TabIndex = 60
        Me.Label21.Text = "原価合計"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(650, 41)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(53, 12)
        Me.Label22.TabIndex = 59
        Me.Label22.Text = "見積合計"
        '
        'txtRomuGokei0
        '
        Me.txtRomuGokei0.Enabled = False
        Me.txtRomuGokei0.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtRomuGokei0.Location = New System.Drawing.Point(711, 36)
        Me.txtRomuGokei0.Name = "txtRomuGokei0"
        Me.txtRomuGokei0.Size = New System.Drawing.Size(86, 19)
        Me.txtRomuGokei0.TabIndex = 57
        Me.txtRomuGokei0.TabStop = False
        Me.txtRomuGokei0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'cmbRomuCat
        '
        Me.cmbRomuCat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbRomuCat.FormattingEnabled = True
        Me.cmbRomuCat.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cmbRomuCat.Location = New System.Drawing.Point(78, 76)
        Me.cmbRomuCat.Name = "cmbRomuCat"
        Me.cmbRomuCat.Size = New System.Drawing.Size(124, 20)
        Me.cmbRomuCat.TabIndex = 56
        Me.cmbRomuCat.TabStop = False
        '
        'cmbTodo
        '
        Me.cmbTodo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbTodo.FormattingEnabled = True
        Me.cmbTodo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.cmbTodo.Location = New System.Drawing.Point(78, 50)
        Me.cmbTodo.Name = "cmbTodo"
        Me.cmbTodo.Size = New System.Drawing.Size(124, 20)
        Me.cmbTodo.TabIndex = 55
        Me.cmbTodo.TabStop = False
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(15, 172)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(86, 22)
        Me.btnHelp.TabIndex = 1
        Me.btnHelp.TabStop = False
        Me.btnHelp.Text = "ﾍﾙﾌﾟ(&H)"
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(846, 172)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(86, 24)
        Me.btnClose.TabIndex = 0
        Me.btnClose.TabStop = False
        Me.btnClose.Text = "閉じる(&C)"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'btnEnd
        '
        Me.btnEnd.Location = New System.Drawing.Point(779, 172)
        Me.btnEnd.Name = "btnEnd"
        Me.btnEnd.Size = New System.Drawing.Size(46, 24)
        Me.btnEnd.TabIndex = 2
        Me.btnEnd.TabStop = False
        Me.btnEnd.Text = ">>|"
        Me.btnEnd.UseVisualStyleBackColor = True
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(739, 172)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(43, 24)
        Me.btnNext.TabIndex = 25
        Me.btnNext.TabStop = False
        Me.btnNext.Text = ">"
        Me.btnNext.UseVisualStyleBackColor = True
        '
        'btnFirst
        '
        Me.btnFirst.Location = New System.Drawing.Point(657, 172)
        Me.btnFirst.Name = "btnFirst"
        Me.btnFirst.Size = New System.Drawing.Size(43, 24)
        Me.btnFirst.TabIndex = 27
        Me.btnFirst.TabStop = False
        Me.btnFirst.Text = "|<<"
        Me.btnFirst.UseVisualStyleBackColor = True
        '
        'btnPrev
        '
        Me.btnPrev.Location = New System.Drawing.Point(697, 172)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(46, 24)
        Me.btnPrev.TabIndex = 26
        Me.btnPrev.TabStop = False
        Me.btnPrev.Text = "<"
        Me.btnPrev.UseVisualStyleBackColor = True
        '
        'btnKetaAll
        '
        Me.btnKetaAll.Location = New System.Drawing.Point(448, 172)
        Me.btnKetaAll.Name = "btnKetaAll"
        Me.btnKetaAll.Size = New System.Drawing.Size(203, 24)
        Me.btnKetaAll.TabIndex = 28
        Me.btnKetaAll.TabStop = False
        Me.btnKetaAll.Text = "小数点以下桁数を全行に適用"
        Me.btnKetaAll.UseVisualStyleBackColor = True
        '
        'frmMeisaiTanpyo
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(963, 201)
        Me.Controls.Add(Me.btnKetaAll)
        Me.Controls.Add(Me.btnFirst)
        Me.Controls.Add(Me.btnPrev)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnEnd)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMeisaiTanpyo"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "単票入力"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.nudRate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTanka, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents btnTankaFont As System.Windows.Forms.Button
    Friend WithEvents btnNumFont As System.Windows.Forms.Button
    Friend WithEvents btnUnitFont As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents btnBikoFont As System.Windows.Forms.Button
    Friend WithEvents txtBiko As System.Windows.Forms.TextBox
    Friend WithEvents nudTanka As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtMitKingaku As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtMitTanka As System.Windows.Forms.TextBox
    Friend WithEvents cmbUnit As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtMitNum As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents btnKikakuFont As System.Windows.Forms.Button
    Friend WithEvents txtKikaku As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnMeishoFont As System.Windows.Forms.Button
    Friend WithEvents txtMeisho As System.Windows.Forms.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents cmbNebiki As System.Windows.Forms.ComboBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents cmbCategory As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cmbAlign As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents txtGenTanka As System.Windows.Forms.TextBox
    Friend WithEvents txtGenNum As System.Windows.Forms.TextBox
    Friend WithEvents btnKingakuFont As System.Windows.Forms.Button
    Friend WithEvents chkHidden As System.Windows.Forms.CheckBox
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents btnEnd As System.Windows.Forms.Button
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtArari As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents txtArariRitu As System.Windows.Forms.TextBox
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnFirst As System.Windows.Forms.Button
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents txtGenKingaku As System.Windows.Forms.TextBox
    Friend WithEvents btnKetaAll As System.Windows.Forms.Button
    Friend WithEvents nudRate As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtMitBugake As System.Windows.Forms.TextBox
    Friend WithEvents lblGenBugake As System.Windows.Forms.Label
    Friend WithEvents lblMitBugake As System.Windows.Forms.Label
    Friend WithEvents txtGenBugake As System.Windows.Forms.TextBox
    Friend WithEvents cmbRomuCat As System.Windows.Forms.ComboBox
    Friend WithEvents cmbTodo As System.Windows.Forms.ComboBox
    Friend WithEvents txtRomuTanka0 As System.Windows.Forms.TextBox
    Friend WithEvents txtRomuKingaku1 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtRomuBugake1 As System.Windows.Forms.TextBox
    Friend WithEvents txtRomuTanka1 As System.Windows.Forms.TextBox
    Friend WithEvents txtRomuKingaku0 As System.Windows.Forms.TextBox
    Friend WithEvents txtRomuBugake0 As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtRomuArariRitu As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtRomuArari As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtRomuGokei1 As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtRomuGokei0 As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents btnRomuAddSetTanka As System.Windows.Forms.Button
    Friend WithEvents txtRomuAddTanka0 As System.Windows.Forms.TextBox
    Friend WithEvents txtRomuAddKingaku1 As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents txtRomuAddBugake1 As System.Windows.Forms.TextBox
    Friend WithEvents txtRomuAddTanka1 As System.Windows.Forms.TextBox
    Friend WithEvents txtRomuAddKingaku0 As System.Windows.Forms.TextBox
    Friend WithEvents txtRomuAddBugake0 As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents btnRomuSetTanka As System.Windows.Forms.Button
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
End Class
