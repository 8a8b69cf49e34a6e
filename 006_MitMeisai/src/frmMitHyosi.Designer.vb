<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMitHyosi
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMitHyosi))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cmbAtena = New System.Windows.Forms.ComboBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.dtSeikyu = New System.Windows.Forms.DateTimePicker()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.dtMitu = New System.Windows.Forms.DateTimePicker()
        Me.chkSeikyu = New System.Windows.Forms.CheckBox()
        Me.chkSeiyaku = New System.Windows.Forms.CheckBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.txtTuboTanka = New System.Windows.Forms.TextBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.txtMenseki = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.txtArariRitu = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.txtArari = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.txtFileInfo = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtAtenaTanto = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtAtenaEigyo = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtAtenaAdr = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtAtenaYubin = New System.Windows.Forms.TextBox()
        Me.cmbKeisho = New System.Windows.Forms.ComboBox()
        Me.btnAtenaSel = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtNo = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtKingakuTax = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtTax = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtKingakuNoTax = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtAtena = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.lblBiko = New System.Windows.Forms.Label()
        Me.txtBiko = New System.Windows.Forms.TextBox()
        Me.lblJyoken = New System.Windows.Forms.Label()
        Me.txtJyoken = New System.Windows.Forms.TextBox()
        Me.lblKikan = New System.Windows.Forms.Label()
        Me.txtYuko = New System.Windows.Forms.TextBox()
        Me.lblNoki = New System.Windows.Forms.Label()
        Me.txtNoki = New System.Windows.Forms.TextBox()
        Me.lblGaiyo = New System.Windows.Forms.Label()
        Me.txtGaiyo = New System.Windows.Forms.TextBox()
        Me.lblBasho = New System.Windows.Forms.Label()
        Me.txtBasho = New System.Windows.Forms.TextBox()
        Me.lblKenmei = New System.Windows.Forms.Label()
        Me.txtKenmei = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.txtTantoEmail = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.txtTantoFax = New System.Windows.Forms.TextBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.txtTantoTel = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.cmbTanto = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.txtEmail = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.txtUrl = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.txtFax = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.txtTel = New System.Windows.Forms.TextBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.txtAdr = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.txtYubin = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.cmbEigyo = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.txtCorp = New System.Windows.Forms.TextBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.txtKoza6 = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.txtKoza5 = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtKoza4 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.txtKoza3 = New System.Windows.Forms.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtKoza2 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.txtKoza1 = New System.Windows.Forms.TextBox()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(1, 2)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(475, 311)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.cmbAtena)
        Me.TabPage1.Controls.Add(Me.Label47)
        Me.TabPage1.Controls.Add(Me.dtSeikyu)
        Me.TabPage1.Controls.Add(Me.Label46)
        Me.TabPage1.Controls.Add(Me.dtMitu)
        Me.TabPage1.Controls.Add(Me.chkSeikyu)
        Me.TabPage1.Controls.Add(Me.chkSeiyaku)
        Me.TabPage1.Controls.Add(Me.Label45)
        Me.TabPage1.Controls.Add(Me.Label44)
        Me.TabPage1.Controls.Add(Me.Label43)
        Me.TabPage1.Controls.Add(Me.Label42)
        Me.TabPage1.Controls.Add(Me.Label41)
        Me.TabPage1.Controls.Add(Me.Label40)
        Me.TabPage1.Controls.Add(Me.Label39)
        Me.TabPage1.Controls.Add(Me.Label38)
        Me.TabPage1.Controls.Add(Me.txtTuboTanka)
        Me.TabPage1.Controls.Add(Me.Label37)
        Me.TabPage1.Controls.Add(Me.txtMenseki)
        Me.TabPage1.Controls.Add(Me.Label35)
        Me.TabPage1.Controls.Add(Me.txtArariRitu)
        Me.TabPage1.Controls.Add(Me.Label36)
        Me.TabPage1.Controls.Add(Me.txtArari)
        Me.TabPage1.Controls.Add(Me.Label34)
        Me.TabPage1.Controls.Add(Me.txtFileInfo)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.txtAtenaTanto)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.txtAtenaEigyo)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.txtAtenaAdr)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.txtAtenaYubin)
        Me.TabPage1.Controls.Add(Me.cmbKeisho)
        Me.TabPage1.Controls.Add(Me.btnAtenaSel)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.txtNo)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtKingakuTax)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtTax)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.txtKingakuNoTax)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtAtena)
        Me.TabPage1.Location = New System.Drawing.Point(4, 21)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(467, 286)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "宛先・合計"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'cmbAtena
        '
        Me.cmbAtena.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAtena.FormattingEnabled = True
        Me.cmbAtena.Location = New System.Drawing.Point(66, 83)
        Me.cmbAtena.Name = "cmbAtena"
        Me.cmbAtena.Size = New System.Drawing.Size(281, 20)
        Me.cmbAtena.TabIndex = 43
        '
        'Label47
        '
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(287, 64)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(41, 12)
        Me.Label47.TabIndex = 42
        Me.Label47.Text = "請求日"
        '
        'dtSeikyu
        '
        Me.dtSeikyu.Location = New System.Drawing.Point(334, 61)
        Me.dtSeikyu.Name = "dtSeikyu"
        Me.dtSeikyu.Size = New System.Drawing.Size(119, 19)
        Me.dtSeikyu.TabIndex = 5
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(287, 43)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(41, 12)
        Me.Label46.TabIndex = 40
        Me.Label46.Text = "見積日"
        '
        'dtMitu
        '
        Me.dtMitu.Location = New System.Drawing.Point(334, 40)
        Me.dtMitu.Name = "dtMitu"
        Me.dtMitu.Size = New System.Drawing.Size(119, 19)
        Me.dtMitu.TabIndex = 4
        '
        'chkSeikyu
        '
        Me.chkSeikyu.AutoSize = True
        Me.chkSeikyu.Location = New System.Drawing.Point(219, 63)
        Me.chkSeikyu.Name = "chkSeikyu"
        Me.chkSeikyu.Size = New System.Drawing.Size(60, 16)
        Me.chkSeikyu.TabIndex = 3
        Me.chkSeikyu.Text = "請求済"
        Me.chkSeikyu.UseVisualStyleBackColor = True
        '
        'chkSeiyaku
        '
        Me.chkSeiyaku.AutoSize = True
        Me.chkSeiyaku.Location = New System.Drawing.Point(219, 43)
        Me.chkSeiyaku.Name = "chkSeiyaku"
        Me.chkSeiyaku.Size = New System.Drawing.Size(48, 16)
        Me.chkSeiyaku.TabIndex = 2
        Me.chkSeiyaku.Text = "成約"
        Me.chkSeiyaku.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(236, 198)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(17, 12)
        Me.Label45.TabIndex = 36
        Me.Label45.Text = "円"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(236, 258)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(17, 12)
        Me.Label44.TabIndex = 35
        Me.Label44.Text = "円"
        '
        'Label43
        '
        Me.Label43.AutoSize = True
        Me.Label43.Location = New System.Drawing.Point(236, 237)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(17, 12)
        Me.Label43.TabIndex = 34
        Me.Label43.Text = "円"
        '
        'Label42
        '
        Me.Label42.AutoSize = True
        Me.Label42.Location = New System.Drawing.Point(449, 220)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(11, 12)
        Me.Label42.TabIndex = 33
        Me.Label42.Text = "%"
        '
        'Label41
        '
        Me.Label41.AutoSize = True
        Me.Label41.Location = New System.Drawing.Point(444, 200)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(17, 12)
        Me.Label41.TabIndex = 32
        Me.Label41.Text = "円"
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(444, 241)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(17, 12)
        Me.Label40.TabIndex = 31
        Me.Label40.Text = "坪"
        '
        'Label39
        '
        Me.Label39.AutoSize = True
        Me.Label39.Location = New System.Drawing.Point(444, 263)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(17, 12)
        Me.Label39.TabIndex = 30
        Me.Label39.Text = "円"
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Location = New System.Drawing.Point(269, 263)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(41, 12)
        Me.Label38.TabIndex = 29
        Me.Label38.Text = "坪単価"
        '
        'txtTuboTanka
        '
        Me.txtTuboTanka.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtTuboTanka.Enabled = False
        Me.txtTuboTanka.Location = New System.Drawing.Point(323, 260)
        Me.txtTuboTanka.Name = "txtTuboTanka"
        Me.txtTuboTanka.Size = New System.Drawing.Size(120, 19)
        Me.txtTuboTanka.TabIndex = 19
        Me.txtTuboTanka.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(269, 241)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(53, 12)
        Me.Label37.TabIndex = 27
        Me.Label37.Text = "延床面積"
        '
        'txtMenseki
        '
        Me.txtMenseki.Location = New System.Drawing.Point(323, 238)
        Me.txtMenseki.Name = "txtMenseki"
        Me.txtMenseki.Size = New System.Drawing.Size(120, 19)
        Me.txtMenseki.TabIndex = 18
        Me.txtMenseki.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label35
        '
        Me.Label35.AutoSize = True
        Me.Label35.Location = New System.Drawing.Point(269, 220)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(41, 12)
        Me.Label35.TabIndex = 25
        Me.Label35.Text = "粗利率"
        '
        'txtArariRitu
        '
        Me.txtArariRitu.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtArariRitu.Enabled = False
        Me.txtArariRitu.Location = New System.Drawing.Point(323, 217)
        Me.txtArariRitu.Name = "txtArariRitu"
        Me.txtArariRitu.Size = New System.Drawing.Size(120, 19)
        Me.txtArariRitu.TabIndex = 17
        Me.txtArariRitu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(269, 199)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(29, 12)
        Me.Label36.TabIndex = 23
        Me.Label36.Text = "粗利"
        '
        'txtArari
        '
        Me.txtArari.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtArari.Enabled = False
        Me.txtArari.Location = New System.Drawing.Point(304, 196)
        Me.txtArari.Name = "txtArari"
        Me.txtArari.Size = New System.Drawing.Size(139, 19)
        Me.txtArari.TabIndex = 16
        Me.txtArari.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Location = New System.Drawing.Point(3, 20)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(57, 12)
        Me.Label34.TabIndex = 21
        Me.Label34.Text = "ﾌｧｲﾙ情報"
        '
        'txtFileInfo
        '
        Me.txtFileInfo.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtFileInfo.Location = New System.Drawing.Point(66, 17)
        Me.txtFileInfo.Name = "txtFileInfo"
        Me.txtFileInfo.Size = New System.Drawing.Size(387, 19)
        Me.txtFileInfo.TabIndex = 0
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(321, 171)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(41, 12)
        Me.Label9.TabIndex = 19
        Me.Label9.Text = "担当者"
        '
        'txtAtenaTanto
        '
        Me.txtAtenaTanto.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtAtenaTanto.Location = New System.Drawing.Point(368, 168)
        Me.txtAtenaTanto.Name = "txtAtenaTanto"
        Me.txtAtenaTanto.Size = New System.Drawing.Size(85, 19)
        Me.txtAtenaTanto.TabIndex = 12
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(21, 171)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 12)
        Me.Label8.TabIndex = 17
        Me.Label8.Text = "営業所"
        '
        'txtAtenaEigyo
        '
        Me.txtAtenaEigyo.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtAtenaEigyo.Location = New System.Drawing.Point(66, 168)
        Me.txtAtenaEigyo.Name = "txtAtenaEigyo"
        Me.txtAtenaEigyo.Size = New System.Drawing.Size(249, 19)
        Me.txtAtenaEigyo.TabIndex = 11
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(169, 150)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(29, 12)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "住所"
        '
        'txtAtenaAdr
        '
        Me.txtAtenaAdr.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtAtenaAdr.Location = New System.Drawing.Point(204, 147)
        Me.txtAtenaAdr.Name = "txtAtenaAdr"
        Me.txtAtenaAdr.Size = New System.Drawing.Size(249, 19)
        Me.txtAtenaAdr.TabIndex = 10
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(33, 150)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(17, 12)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "〒"
        '
        'txtAtenaYubin
        '
        Me.txtAtenaYubin.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtAtenaYubin.Location = New System.Drawing.Point(66, 146)
        Me.txtAtenaYubin.Name = "txtAtenaYubin"
        Me.txtAtenaYubin.Size = New System.Drawing.Size(97, 19)
        Me.txtAtenaYubin.TabIndex = 9
        '
        'cmbKeisho
        '
        Me.cmbKeisho.FormattingEnabled = True
        Me.cmbKeisho.Location = New System.Drawing.Point(353, 120)
        Me.cmbKeisho.Name = "cmbKeisho"
        Me.cmbKeisho.Size = New System.Drawing.Size(60, 20)
        Me.cmbKeisho.TabIndex = 8
        '
        'btnAtenaSel
        '
        Me.btnAtenaSel.Location = New System.Drawing.Point(353, 96)
        Me.btnAtenaSel.Name = "btnAtenaSel"
        Me.btnAtenaSel.Size = New System.Drawing.Size(58, 23)
        Me.btnAtenaSel.TabIndex = 7
        Me.btnAtenaSel.Text = "選択"
        Me.btnAtenaSel.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(31, 46)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(19, 12)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "No"
        '
        'txtNo
        '
        Me.txtNo.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtNo.Location = New System.Drawing.Point(66, 43)
        Me.txtNo.Name = "txtNo"
        Me.txtNo.Size = New System.Drawing.Size(132, 19)
        Me.txtNo.TabIndex = 1
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(15, 198)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "税込合計金額"
        '
        'txtKingakuTax
        '
        Me.txtKingakuTax.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtKingakuTax.Enabled = False
        Me.txtKingakuTax.Location = New System.Drawing.Point(98, 195)
        Me.txtKingakuTax.Name = "txtKingakuTax"
        Me.txtKingakuTax.Size = New System.Drawing.Size(132, 19)
        Me.txtKingakuTax.TabIndex = 15
        Me.txtKingakuTax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(25, 258)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "消費税額"
        '
        'txtTax
        '
        Me.txtTax.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtTax.Enabled = False
        Me.txtTax.Location = New System.Drawing.Point(98, 255)
        Me.txtTax.Name = "txtTax"
        Me.txtTax.Size = New System.Drawing.Size(132, 19)
        Me.txtTax.TabIndex = 14
        Me.txtTax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(15, 237)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(77, 12)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "税抜合計金額"
        '
        'txtKingakuNoTax
        '
        Me.txtKingakuNoTax.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.txtKingakuNoTax.Enabled = False
        Me.txtKingakuNoTax.Location = New System.Drawing.Point(98, 234)
        Me.txtKingakuNoTax.Name = "txtKingakuNoTax"
        Me.txtKingakuNoTax.Size = New System.Drawing.Size(132, 19)
        Me.txtKingakuNoTax.TabIndex = 13
        Me.txtKingakuNoTax.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(31, 105)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(29, 12)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "宛先"
        '
        'txtAtena
        '
        Me.txtAtena.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtAtena.Location = New System.Drawing.Point(66, 102)
        Me.txtAtena.Multiline = True
        Me.txtAtena.Name = "txtAtena"
        Me.txtAtena.Size = New System.Drawing.Size(281, 38)
        Me.txtAtena.TabIndex = 6
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.lblBiko)
        Me.TabPage2.Controls.Add(Me.txtBiko)
        Me.TabPage2.Controls.Add(Me.lblJyoken)
        Me.TabPage2.Controls.Add(Me.txtJyoken)
        Me.TabPage2.Controls.Add(Me.lblKikan)
        Me.TabPage2.Controls.Add(Me.txtYuko)
        Me.TabPage2.Controls.Add(Me.lblNoki)
        Me.TabPage2.Controls.Add(Me.txtNoki)
        Me.TabPage2.Controls.Add(Me.lblGaiyo)
        Me.TabPage2.Controls.Add(Me.txtGaiyo)
        Me.TabPage2.Controls.Add(Me.lblBasho)
        Me.TabPage2.Controls.Add(Me.txtBasho)
        Me.TabPage2.Controls.Add(Me.lblKenmei)
        Me.TabPage2.Controls.Add(Me.txtKenmei)
        Me.TabPage2.Location = New System.Drawing.Point(4, 21)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(467, 286)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "概要"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'lblBiko
        '
        Me.lblBiko.AutoSize = True
        Me.lblBiko.Location = New System.Drawing.Point(12, 185)
        Me.lblBiko.Name = "lblBiko"
        Me.lblBiko.Size = New System.Drawing.Size(45, 12)
        Me.lblBiko.TabIndex = 43
        Me.lblBiko.Text = "備　　考"
        Me.lblBiko.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtBiko
        '
        Me.txtBiko.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtBiko.Location = New System.Drawing.Point(63, 182)
        Me.txtBiko.Multiline = True
        Me.txtBiko.Name = "txtBiko"
        Me.txtBiko.Size = New System.Drawing.Size(387, 55)
        Me.txtBiko.TabIndex = 6
        '
        'lblJyoken
        '
        Me.lblJyoken.AutoSize = True
        Me.lblJyoken.Location = New System.Drawing.Point(4, 160)
        Me.lblJyoken.Name = "lblJyoken"
        Me.lblJyoken.Size = New System.Drawing.Size(53, 12)
        Me.lblJyoken.TabIndex = 41
        Me.lblJyoken.Text = "支払条件"
        Me.lblJyoken.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtJyoken
        '
        Me.txtJyoken.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtJyoken.Location = New System.Drawing.Point(63, 157)
        Me.txtJyoken.Name = "txtJyoken"
        Me.txtJyoken.Size = New System.Drawing.Size(387, 19)
        Me.txtJyoken.TabIndex = 5
        '
        'lblKikan
        '
        Me.lblKikan.AutoSize = True
        Me.lblKikan.Location = New System.Drawing.Point(4, 139)
        Me.lblKikan.Name = "lblKikan"
        Me.lblKikan.Size = New System.Drawing.Size(53, 12)
        Me.lblKikan.TabIndex = 39
        Me.lblKikan.Text = "有効期間"
        Me.lblKikan.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtYuko
        '
        Me.txtYuko.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtYuko.Location = New System.Drawing.Point(63, 136)
        Me.txtYuko.Name = "txtYuko"
        Me.txtYuko.Size = New System.Drawing.Size(387, 19)
        Me.txtYuko.TabIndex = 4
        '
        'lblNoki
        '
        Me.lblNoki.AutoSize = True
        Me.lblNoki.Location = New System.Drawing.Point(4, 118)
        Me.lblNoki.Name = "lblNoki"
        Me.lblNoki.Size = New System.Drawing.Size(53, 12)
        Me.lblNoki.TabIndex = 37
        Me.lblNoki.Text = "工事期間"
        Me.lblNoki.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtNoki
        '
        Me.txtNoki.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtNoki.Location = New System.Drawing.Point(63, 115)
        Me.txtNoki.Name = "txtNoki"
        Me.txtNoki.Size = New System.Drawing.Size(387, 19)
        Me.txtNoki.TabIndex = 3
        '
        'lblGaiyo
        '
        Me.lblGaiyo.AutoSize = True
        Me.lblGaiyo.Location = New System.Drawing.Point(7, 96)
        Me.lblGaiyo.Name = "lblGaiyo"
        Me.lblGaiyo.Size = New System.Drawing.Size(53, 12)
        Me.lblGaiyo.TabIndex = 35
        Me.lblGaiyo.Text = "工事概要"
        Me.lblGaiyo.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtGaiyo
        '
        Me.txtGaiyo.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtGaiyo.Location = New System.Drawing.Point(63, 93)
        Me.txtGaiyo.Name = "txtGaiyo"
        Me.txtGaiyo.Size = New System.Drawing.Size(387, 19)
        Me.txtGaiyo.TabIndex = 2
        '
        'lblBasho
        '
        Me.lblBasho.AutoSize = True
        Me.lblBasho.Location = New System.Drawing.Point(7, 74)
        Me.lblBasho.Name = "lblBasho"
        Me.lblBasho.Size = New System.Drawing.Size(53, 12)
        Me.lblBasho.TabIndex = 33
        Me.lblBasho.Text = "工事場所"
        Me.lblBasho.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtBasho
        '
        Me.txtBasho.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtBasho.Location = New System.Drawing.Point(63, 71)
        Me.txtBasho.Name = "txtBasho"
        Me.txtBasho.Size = New System.Drawing.Size(387, 19)
        Me.txtBasho.TabIndex = 1
        '
        'lblKenmei
        '
        Me.lblKenmei.AutoSize = True
        Me.lblKenmei.Location = New System.Drawing.Point(7, 53)
        Me.lblKenmei.Name = "lblKenmei"
        Me.lblKenmei.Size = New System.Drawing.Size(53, 12)
        Me.lblKenmei.TabIndex = 31
        Me.lblKenmei.Text = "工事件名"
        Me.lblKenmei.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'txtKenmei
        '
        Me.txtKenmei.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtKenmei.Location = New System.Drawing.Point(63, 50)
        Me.txtKenmei.Name = "txtKenmei"
        Me.txtKenmei.Size = New System.Drawing.Size(387, 19)
        Me.txtKenmei.TabIndex = 0
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label33)
        Me.TabPage3.Controls.Add(Me.txtTantoEmail)
        Me.TabPage3.Controls.Add(Me.Label31)
        Me.TabPage3.Controls.Add(Me.txtTantoFax)
        Me.TabPage3.Controls.Add(Me.Label32)
        Me.TabPage3.Controls.Add(Me.txtTantoTel)
        Me.TabPage3.Controls.Add(Me.Label30)
        Me.TabPage3.Controls.Add(Me.cmbTanto)
        Me.TabPage3.Controls.Add(Me.Label29)
        Me.TabPage3.Controls.Add(Me.txtEmail)
        Me.TabPage3.Controls.Add(Me.Label28)
        Me.TabPage3.Controls.Add(Me.txtUrl)
        Me.TabPage3.Controls.Add(Me.Label27)
        Me.TabPage3.Controls.Add(Me.txtFax)
        Me.TabPage3.Controls.Add(Me.Label26)
        Me.TabPage3.Controls.Add(Me.txtTel)
        Me.TabPage3.Controls.Add(Me.Label24)
        Me.TabPage3.Controls.Add(Me.txtAdr)
        Me.TabPage3.Controls.Add(Me.Label25)
        Me.TabPage3.Controls.Add(Me.txtYubin)
        Me.TabPage3.Controls.Add(Me.Label23)
        Me.TabPage3.Controls.Add(Me.cmbEigyo)
        Me.TabPage3.Controls.Add(Me.Label22)
        Me.TabPage3.Controls.Add(Me.txtCorp)
        Me.TabPage3.Location = New System.Drawing.Point(4, 21)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(467, 286)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "自社"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(41, 257)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(33, 12)
        Me.Label33.TabIndex = 35
        Me.Label33.Text = "Email"
        '
        'txtTantoEmail
        '
        Me.txtTantoEmail.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTantoEmail.Location = New System.Drawing.Point(76, 254)
        Me.txtTantoEmail.Name = "txtTantoEmail"
        Me.txtTantoEmail.Size = New System.Drawing.Size(320, 19)
        Me.txtTantoEmail.TabIndex = 11
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(225, 235)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(27, 12)
        Me.Label31.TabIndex = 33
        Me.Label31.Text = "FAX"
        '
        'txtTantoFax
        '
        Me.txtTantoFax.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTantoFax.Location = New System.Drawing.Point(259, 232)
        Me.txtTantoFax.Name = "txtTantoFax"
        Me.txtTantoFax.Size = New System.Drawing.Size(137, 19)
        Me.txtTantoFax.TabIndex = 10
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(42, 235)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(25, 12)
        Me.Label32.TabIndex = 31
        Me.Label32.Text = "TEL"
        '
        'txtTantoTel
        '
        Me.txtTantoTel.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTantoTel.Location = New System.Drawing.Point(76, 232)
        Me.txtTantoTel.Name = "txtTantoTel"
        Me.txtTantoTel.Size = New System.Drawing.Size(137, 19)
        Me.txtTantoTel.TabIndex = 9
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(29, 212)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(41, 12)
        Me.Label30.TabIndex = 29
        Me.Label30.Text = "担当者"
        '
        'cmbTanto
        '
        Me.cmbTanto.FormattingEnabled = True
        Me.cmbTanto.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.cmbTanto.Location = New System.Drawing.Point(76, 209)
        Me.cmbTanto.Name = "cmbTanto"
        Me.cmbTanto.Size = New System.Drawing.Size(320, 20)
        Me.cmbTanto.TabIndex = 8
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(42, 184)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(33, 12)
        Me.Label29.TabIndex = 27
        Me.Label29.Text = "Email"
        '
        'txtEmail
        '
        Me.txtEmail.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtEmail.Location = New System.Drawing.Point(76, 181)
        Me.txtEmail.Name = "txtEmail"
        Me.txtEmail.Size = New System.Drawing.Size(320, 19)
        Me.txtEmail.TabIndex = 7
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(42, 163)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(27, 12)
        Me.Label28.TabIndex = 25
        Me.Label28.Text = "URL"
        '
        'txtUrl
        '
        Me.txtUrl.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtUrl.Location = New System.Drawing.Point(76, 159)
        Me.txtUrl.Name = "txtUrl"
        Me.txtUrl.Size = New System.Drawing.Size(320, 19)
        Me.txtUrl.TabIndex = 6
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(225, 141)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(27, 12)
        Me.Label27.TabIndex = 23
        Me.Label27.Text = "FAX"
        '
        'txtFax
        '
        Me.txtFax.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtFax.Location = New System.Drawing.Point(259, 138)
        Me.txtFax.Name = "txtFax"
        Me.txtFax.Size = New System.Drawing.Size(137, 19)
        Me.txtFax.TabIndex = 5
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(42, 141)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(25, 12)
        Me.Label26.TabIndex = 21
        Me.Label26.Text = "TEL"
        '
        'txtTel
        '
        Me.txtTel.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtTel.Location = New System.Drawing.Point(76, 138)
        Me.txtTel.Name = "txtTel"
        Me.txtTel.Size = New System.Drawing.Size(137, 19)
        Me.txtTel.TabIndex = 4
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Location = New System.Drawing.Point(41, 108)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(29, 12)
        Me.Label24.TabIndex = 19
        Me.Label24.Text = "住所"
        '
        'txtAdr
        '
        Me.txtAdr.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.txtAdr.Location = New System.Drawing.Point(76, 101)
        Me.txtAdr.Multiline = True
        Me.txtAdr.Name = "txtAdr"
        Me.txtAdr.Size = New System.Drawing.Size(320, 34)
        Me.txtAdr.TabIndex = 3
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(42, 83)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(17, 12)
        Me.Label25.TabIndex = 17
        Me.Label25.Text = "〒"
        '
        'txtYubin
        '
        Me.txtYubin.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtYubin.Location = New System.Drawing.Point(76, 80)
        Me.txtYubin.Name = "txtYubin"
        Me.txtYubin.Size = New System.Drawing.Size(97, 19)
        Me.txtYubin.TabIndex = 2
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Location = New System.Drawing.Point(29, 61)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(41, 12)
        Me.Label23.TabIndex = 13
        Me.Label23.Text = "営業所"
        '
        'cmbEigyo
        '
        Me.cmbEigyo.FormattingEnabled = True
        Me.cmbEigyo.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.cmbEigyo.Location = New System.Drawing.Point(76, 58)
        Me.cmbEigyo.Name = "cmbEigyo"
        Me.cmbEigyo.Size = New System.Drawing.Size(320, 20)
        Me.cmbEigyo.TabIndex = 1
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Location = New System.Drawing.Point(29, 26)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(41, 12)
        Me.Label22.TabIndex = 3
        Me.Label22.Text = "会社名"
        '
        'txtCorp
        '
        Me.txtCorp.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtCorp.Location = New System.Drawing.Point(76, 23)
        Me.txtCorp.Multiline = True
        Me.txtCorp.Name = "txtCorp"
        Me.txtCorp.Size = New System.Drawing.Size(320, 34)
        Me.txtCorp.TabIndex = 0
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Label21)
        Me.TabPage4.Controls.Add(Me.txtKoza6)
        Me.TabPage4.Controls.Add(Me.Label20)
        Me.TabPage4.Controls.Add(Me.txtKoza5)
        Me.TabPage4.Controls.Add(Me.Label19)
        Me.TabPage4.Controls.Add(Me.txtKoza4)
        Me.TabPage4.Controls.Add(Me.Label18)
        Me.TabPage4.Controls.Add(Me.txtKoza3)
        Me.TabPage4.Controls.Add(Me.Label17)
        Me.TabPage4.Controls.Add(Me.txtKoza2)
        Me.TabPage4.Controls.Add(Me.Label16)
        Me.TabPage4.Controls.Add(Me.txtKoza1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 21)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(467, 286)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "振込口座"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Location = New System.Drawing.Point(55, 158)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(27, 12)
        Me.Label21.TabIndex = 27
        Me.Label21.Text = "No.6"
        '
        'txtKoza6
        '
        Me.txtKoza6.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKoza6.Location = New System.Drawing.Point(88, 155)
        Me.txtKoza6.Name = "txtKoza6"
        Me.txtKoza6.Size = New System.Drawing.Size(351, 19)
        Me.txtKoza6.TabIndex = 5
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Location = New System.Drawing.Point(55, 133)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(27, 12)
        Me.Label20.TabIndex = 25
        Me.Label20.Text = "No.5"
        '
        'txtKoza5
        '
        Me.txtKoza5.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKoza5.Location = New System.Drawing.Point(88, 130)
        Me.txtKoza5.Name = "txtKoza5"
        Me.txtKoza5.Size = New System.Drawing.Size(351, 19)
        Me.txtKoza5.TabIndex = 4
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Location = New System.Drawing.Point(55, 108)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(27, 12)
        Me.Label19.TabIndex = 23
        Me.Label19.Text = "No.4"
        '
        'txtKoza4
        '
        Me.txtKoza4.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKoza4.Location = New System.Drawing.Point(88, 105)
        Me.txtKoza4.Name = "txtKoza4"
        Me.txtKoza4.Size = New System.Drawing.Size(351, 19)
        Me.txtKoza4.TabIndex = 3
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Location = New System.Drawing.Point(55, 83)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(27, 12)
        Me.Label18.TabIndex = 21
        Me.Label18.Text = "No.3"
        '
        'txtKoza3
        '
        Me.txtKoza3.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKoza3.Location = New System.Drawing.Point(88, 80)
        Me.txtKoza3.Name = "txtKoza3"
        Me.txtKoza3.Size = New System.Drawing.Size(351, 19)
        Me.txtKoza3.TabIndex = 2
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Location = New System.Drawing.Point(55, 58)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(27, 12)
        Me.Label17.TabIndex = 19
        Me.Label17.Text = "No.2"
        '
        'txtKoza2
        '
        Me.txtKoza2.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKoza2.Location = New System.Drawing.Point(88, 55)
        Me.txtKoza2.Name = "txtKoza2"
        Me.txtKoza2.Size = New System.Drawing.Size(351, 19)
        Me.txtKoza2.TabIndex = 1
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Location = New System.Drawing.Point(55, 33)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(27, 12)
        Me.Label16.TabIndex = 17
        Me.Label16.Text = "No.1"
        '
        'txtKoza1
        '
        Me.txtKoza1.ImeMode = System.Windows.Forms.ImeMode.Hiragana
        Me.txtKoza1.Location = New System.Drawing.Point(88, 30)
        Me.txtKoza1.Name = "txtKoza1"
        Me.txtKoza1.Size = New System.Drawing.Size(351, 19)
        Me.txtKoza1.TabIndex = 0
        '
        'frmMitHyosi
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(478, 314)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmMitHyosi"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "見積書　表紙部"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents txtAtena As System.Windows.Forms.TextBox
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtKingakuTax As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtTax As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtKingakuNoTax As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtAtenaYubin As System.Windows.Forms.TextBox
    Friend WithEvents cmbKeisho As System.Windows.Forms.ComboBox
    Friend WithEvents btnAtenaSel As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtNo As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtAtenaEigyo As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtAtenaAdr As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents txtAtenaTanto As System.Windows.Forms.TextBox
    Friend WithEvents lblKikan As System.Windows.Forms.Label
    Friend WithEvents txtYuko As System.Windows.Forms.TextBox
    Friend WithEvents lblNoki As System.Windows.Forms.Label
    Friend WithEvents txtNoki As System.Windows.Forms.TextBox
    Friend WithEvents lblGaiyo As System.Windows.Forms.Label
    Friend WithEvents txtGaiyo As System.Windows.Forms.TextBox
    Friend WithEvents lblBasho As System.Windows.Forms.Label
    Friend WithEvents txtBasho As System.Windows.Forms.TextBox
    Friend WithEvents lblKenmei As System.Windows.Forms.Label
    Friend WithEvents txtKenmei As System.Windows.Forms.TextBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents lblJyoken As System.Windows.Forms.Label
    Friend WithEvents txtJyoken As System.Windows.Forms.TextBox
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents txtKoza6 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents txtKoza5 As System.Windows.Forms.TextBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtKoza4 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents txtKoza3 As System.Windows.Forms.TextBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtKoza2 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtKoza1 As System.Windows.Forms.TextBox
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents txtEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents txtUrl As System.Windows.Forms.TextBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents txtFax As System.Windows.Forms.TextBox
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents txtTel As System.Windows.Forms.TextBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents txtAdr As System.Windows.Forms.TextBox
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents txtYubin As System.Windows.Forms.TextBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents cmbEigyo As System.Windows.Forms.ComboBox
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents txtCorp As System.Windows.Forms.TextBox
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents txtTantoEmail As System.Windows.Forms.TextBox
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents txtTantoFax As System.Windows.Forms.TextBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents txtTantoTel As System.Windows.Forms.TextBox
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents cmbTanto As System.Windows.Forms.ComboBox
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txtArariRitu As System.Windows.Forms.TextBox
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents txtArari As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents txtFileInfo As System.Windows.Forms.TextBox
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents txtTuboTanka As System.Windows.Forms.TextBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents txtMenseki As System.Windows.Forms.TextBox
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents dtMitu As System.Windows.Forms.DateTimePicker
    Friend WithEvents chkSeikyu As System.Windows.Forms.CheckBox
    Friend WithEvents chkSeiyaku As System.Windows.Forms.CheckBox
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents dtSeikyu As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents lblBiko As System.Windows.Forms.Label
    Friend WithEvents txtBiko As System.Windows.Forms.TextBox
    Friend WithEvents cmbAtena As System.Windows.Forms.ComboBox
End Class
