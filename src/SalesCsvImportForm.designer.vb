Partial Class SalesCsvImportForm
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel()
        Me.lblMemo1 = New System.Windows.Forms.Label()
        Me.CntHP = New cntHeadPanel.cntHeadPanel()
        Me.lbl処理区分 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblRead_Co = New System.Windows.Forms.Label()
        Me.OkCountLabel = New System.Windows.Forms.Label()
        Me.lblOKNG_Co = New System.Windows.Forms.Label()
        Me.lblSyori_Co = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblTouroku_Co = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtOK_File = New System.Windows.Forms.TextBox()
        Me.lblERR_Memo = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtNG_File = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtRead_File = New System.Windows.Forms.TextBox()
        Me.CboTENPO = New System.Windows.Forms.ComboBox()
        Me.txtTENPO = New NnsTextBox.NnsTextBox()
        Me.lblTenpoNM = New System.Windows.Forms.Label()
        Me.lblTenpo = New System.Windows.Forms.Label()
        Me.txtREGNO = New NnsTextBox.NnsTextBox()
        Me.lblREGNO = New System.Windows.Forms.Label()
        Me.txtSDATE = New NnsTextBox.NnsTextBox()
        Me.lblSDATE = New System.Windows.Forms.Label()
        Me.txtMeisai = New NnsTextBox.NnsTextBox()
        Me.lblMeisai = New System.Windows.Forms.Label()
        Me.NgCountLabel = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 616)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1012, 100)
        Me.CntFP.TabIndex = 0
        Me.CntFP.TabStop = False
        '
        'lblMemo1
        '
        Me.lblMemo1.BackColor = System.Drawing.Color.Transparent
        Me.lblMemo1.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMemo1.ForeColor = System.Drawing.Color.Blue
        Me.lblMemo1.Location = New System.Drawing.Point(8, 592)
        Me.lblMemo1.Name = "lblMemo1"
        Me.lblMemo1.Size = New System.Drawing.Size(996, 24)
        Me.lblMemo1.TabIndex = 0
        Me.lblMemo1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, -4)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1012, 96)
        Me.CntHP.TabIndex = 0
        Me.CntHP.TabStop = False
        '
        'lbl処理区分
        '
        Me.lbl処理区分.BackColor = System.Drawing.Color.LightGreen
        Me.lbl処理区分.Font = New System.Drawing.Font("ＭＳ ゴシック", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl処理区分.Location = New System.Drawing.Point(4, 59)
        Me.lbl処理区分.Name = "lbl処理区分"
        Me.lbl処理区分.Size = New System.Drawing.Size(256, 32)
        Me.lbl処理区分.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(65, 406)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(124, 28)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "データ件数 : "
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(333, 406)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(184, 28)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "正常件数 : "
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(333, 434)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(184, 28)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "未処理件数 : "
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblRead_Co
        '
        Me.lblRead_Co.BackColor = System.Drawing.Color.White
        Me.lblRead_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblRead_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblRead_Co.ForeColor = System.Drawing.Color.Black
        Me.lblRead_Co.Location = New System.Drawing.Point(189, 406)
        Me.lblRead_Co.Name = "lblRead_Co"
        Me.lblRead_Co.Size = New System.Drawing.Size(138, 28)
        Me.lblRead_Co.TabIndex = 14
        Me.lblRead_Co.Text = "0 "
        Me.lblRead_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'OkCountLabel
        '
        Me.OkCountLabel.BackColor = System.Drawing.Color.White
        Me.OkCountLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.OkCountLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.OkCountLabel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OkCountLabel.Location = New System.Drawing.Point(517, 406)
        Me.OkCountLabel.Name = "OkCountLabel"
        Me.OkCountLabel.Size = New System.Drawing.Size(124, 28)
        Me.OkCountLabel.TabIndex = 15
        Me.OkCountLabel.Text = "　"
        Me.OkCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblOKNG_Co
        '
        Me.lblOKNG_Co.BackColor = System.Drawing.Color.White
        Me.lblOKNG_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblOKNG_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblOKNG_Co.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblOKNG_Co.Location = New System.Drawing.Point(517, 434)
        Me.lblOKNG_Co.Name = "lblOKNG_Co"
        Me.lblOKNG_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblOKNG_Co.TabIndex = 16
        Me.lblOKNG_Co.Text = "　"
        Me.lblOKNG_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSyori_Co
        '
        Me.lblSyori_Co.BackColor = System.Drawing.Color.White
        Me.lblSyori_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSyori_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSyori_Co.ForeColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lblSyori_Co.Location = New System.Drawing.Point(762, 406)
        Me.lblSyori_Co.Name = "lblSyori_Co"
        Me.lblSyori_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblSyori_Co.TabIndex = 18
        Me.lblSyori_Co.Text = "0 "
        Me.lblSyori_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(649, 406)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(124, 28)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "処理件数 : "
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblTouroku_Co
        '
        Me.lblTouroku_Co.BackColor = System.Drawing.Color.White
        Me.lblTouroku_Co.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTouroku_Co.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTouroku_Co.ForeColor = System.Drawing.Color.Blue
        Me.lblTouroku_Co.Location = New System.Drawing.Point(762, 434)
        Me.lblTouroku_Co.Name = "lblTouroku_Co"
        Me.lblTouroku_Co.Size = New System.Drawing.Size(124, 28)
        Me.lblTouroku_Co.TabIndex = 21
        Me.lblTouroku_Co.Text = "0 "
        Me.lblTouroku_Co.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(649, 434)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(124, 28)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "登録件数 : "
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtOK_File
        '
        Me.txtOK_File.BackColor = System.Drawing.SystemColors.Control
        Me.txtOK_File.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtOK_File.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.txtOK_File.Location = New System.Drawing.Point(22, 527)
        Me.txtOK_File.Name = "txtOK_File"
        Me.txtOK_File.ReadOnly = True
        Me.txtOK_File.Size = New System.Drawing.Size(960, 26)
        Me.txtOK_File.TabIndex = 34
        Me.txtOK_File.Text = "aaaaa"
        Me.txtOK_File.Visible = False
        '
        'lblERR_Memo
        '
        Me.lblERR_Memo.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblERR_Memo.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.lblERR_Memo.Location = New System.Drawing.Point(486, 559)
        Me.lblERR_Memo.Name = "lblERR_Memo"
        Me.lblERR_Memo.Size = New System.Drawing.Size(496, 28)
        Me.lblERR_Memo.TabIndex = 33
        Me.lblERR_Memo.Text = "エラーデーターがあります。確認してください。"
        Me.lblERR_Memo.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.lblERR_Memo.Visible = False
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.Red
        Me.Label8.Location = New System.Drawing.Point(22, 559)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(192, 28)
        Me.Label8.TabIndex = 32
        Me.Label8.Text = "エラーファイル :"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label8.Visible = False
        '
        'txtNG_File
        '
        Me.txtNG_File.BackColor = System.Drawing.SystemColors.Control
        Me.txtNG_File.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNG_File.ForeColor = System.Drawing.Color.Red
        Me.txtNG_File.Location = New System.Drawing.Point(22, 587)
        Me.txtNG_File.Name = "txtNG_File"
        Me.txtNG_File.ReadOnly = True
        Me.txtNG_File.Size = New System.Drawing.Size(960, 26)
        Me.txtNG_File.TabIndex = 31
        Me.txtNG_File.Visible = False
        '
        'Label5
        '
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(22, 496)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(192, 28)
        Me.Label5.TabIndex = 30
        Me.Label5.Text = "バックアップファイル :"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label5.Visible = False
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(23, 130)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 28)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "取込ファイル :"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtRead_File
        '
        Me.txtRead_File.AcceptsTab = True
        Me.txtRead_File.Enabled = False
        Me.txtRead_File.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtRead_File.Location = New System.Drawing.Point(23, 158)
        Me.txtRead_File.Name = "txtRead_File"
        Me.txtRead_File.ReadOnly = True
        Me.txtRead_File.Size = New System.Drawing.Size(960, 26)
        Me.txtRead_File.TabIndex = 28
        '
        'CboTENPO
        '
        Me.CboTENPO.AccessibleDescription = "'   Ver 2.0.8.0     2013/11/06      店舗・仕入先　検索追加" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.CboTENPO.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboTENPO.Font = New System.Drawing.Font("MS UI Gothic", 15.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CboTENPO.FormattingEnabled = True
        Me.CboTENPO.Location = New System.Drawing.Point(325, 226)
        Me.CboTENPO.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.CboTENPO.Name = "CboTENPO"
        Me.CboTENPO.Size = New System.Drawing.Size(18, 28)
        Me.CboTENPO.TabIndex = 61
        Me.CboTENPO.TabStop = False
        '
        'txtTENPO
        '
        Me.txtTENPO.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTENPO.Location = New System.Drawing.Point(189, 226)
        Me.txtTENPO.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtTENPO.MaxLength = 6
        Me.txtTENPO.Name = "txtTENPO"
        Me.txtTENPO.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.hankaku
        Me.txtTENPO.NnsDecimal = 0
        Me.txtTENPO.NnsDefault = ""
        Me.txtTENPO.NnsErrValue = False
        Me.txtTENPO.NnsExitCheck = True
        Me.txtTENPO.NnsFormat = ""
        Me.txtTENPO.NnsMaxByte = 6
        Me.txtTENPO.NnsMaxValue = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.txtTENPO.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtTENPO.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.hankaku
        Me.txtTENPO.NnsMsg = ""
        Me.txtTENPO.NnsNextFocus = True
        Me.txtTENPO.NnsOnlyChar = ""
        Me.txtTENPO.NnsSelAll = True
        Me.txtTENPO.Nnsﾏｲﾅｽ = False
        Me.txtTENPO.Size = New System.Drawing.Size(138, 28)
        Me.txtTENPO.TabIndex = 1
        Me.txtTENPO.Tag = "151"
        Me.txtTENPO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblTenpoNM
        '
        Me.lblTenpoNM.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.lblTenpoNM.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpoNM.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpoNM.ForeColor = System.Drawing.Color.Black
        Me.lblTenpoNM.Location = New System.Drawing.Point(343, 226)
        Me.lblTenpoNM.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lblTenpoNM.Name = "lblTenpoNM"
        Me.lblTenpoNM.Size = New System.Drawing.Size(290, 28)
        Me.lblTenpoNM.TabIndex = 60
        Me.lblTenpoNM.Text = "                "
        Me.lblTenpoNM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'lblTenpo
        '
        Me.lblTenpo.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblTenpo.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTenpo.Location = New System.Drawing.Point(65, 226)
        Me.lblTenpo.Margin = New System.Windows.Forms.Padding(3, 2, 0, 2)
        Me.lblTenpo.Name = "lblTenpo"
        Me.lblTenpo.Size = New System.Drawing.Size(124, 28)
        Me.lblTenpo.TabIndex = 59
        Me.lblTenpo.Text = "店舗 : "
        Me.lblTenpo.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtREGNO
        '
        Me.txtREGNO.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtREGNO.Location = New System.Drawing.Point(189, 266)
        Me.txtREGNO.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtREGNO.MaxLength = 4
        Me.txtREGNO.Name = "txtREGNO"
        Me.txtREGNO.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.hankaku
        Me.txtREGNO.NnsDecimal = 0
        Me.txtREGNO.NnsDefault = ""
        Me.txtREGNO.NnsErrValue = False
        Me.txtREGNO.NnsExitCheck = True
        Me.txtREGNO.NnsFormat = ""
        Me.txtREGNO.NnsMaxByte = 4
        Me.txtREGNO.NnsMaxValue = New Decimal(New Integer() {9999, 0, 0, 0})
        Me.txtREGNO.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtREGNO.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.hankaku
        Me.txtREGNO.NnsMsg = ""
        Me.txtREGNO.NnsNextFocus = True
        Me.txtREGNO.NnsOnlyChar = ""
        Me.txtREGNO.NnsSelAll = True
        Me.txtREGNO.Nnsﾏｲﾅｽ = False
        Me.txtREGNO.Size = New System.Drawing.Size(138, 28)
        Me.txtREGNO.TabIndex = 2
        Me.txtREGNO.Tag = "152"
        Me.txtREGNO.Text = "9999/88/77"
        Me.txtREGNO.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblREGNO
        '
        Me.lblREGNO.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblREGNO.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblREGNO.Location = New System.Drawing.Point(65, 266)
        Me.lblREGNO.Margin = New System.Windows.Forms.Padding(3, 2, 0, 2)
        Me.lblREGNO.Name = "lblREGNO"
        Me.lblREGNO.Size = New System.Drawing.Size(124, 28)
        Me.lblREGNO.TabIndex = 63
        Me.lblREGNO.Text = "レジ番号 : "
        Me.lblREGNO.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtSDATE
        '
        Me.txtSDATE.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSDATE.Location = New System.Drawing.Point(189, 306)
        Me.txtSDATE.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtSDATE.MaxLength = 10
        Me.txtSDATE.Name = "txtSDATE"
        Me.txtSDATE.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.hankaku
        Me.txtSDATE.NnsDecimal = 0
        Me.txtSDATE.NnsDefault = ""
        Me.txtSDATE.NnsErrValue = False
        Me.txtSDATE.NnsExitCheck = True
        Me.txtSDATE.NnsFormat = ""
        Me.txtSDATE.NnsMaxByte = 10
        Me.txtSDATE.NnsMaxValue = New Decimal(New Integer() {1410065407, 2, 0, 0})
        Me.txtSDATE.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtSDATE.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.ALL_KIGOU
        Me.txtSDATE.NnsMsg = ""
        Me.txtSDATE.NnsNextFocus = True
        Me.txtSDATE.NnsOnlyChar = ""
        Me.txtSDATE.NnsSelAll = True
        Me.txtSDATE.Nnsﾏｲﾅｽ = False
        Me.txtSDATE.Size = New System.Drawing.Size(138, 28)
        Me.txtSDATE.TabIndex = 3
        Me.txtSDATE.Tag = "153"
        Me.txtSDATE.Text = "9999/88/77"
        Me.txtSDATE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblSDATE
        '
        Me.lblSDATE.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblSDATE.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSDATE.Location = New System.Drawing.Point(65, 306)
        Me.lblSDATE.Margin = New System.Windows.Forms.Padding(3, 2, 0, 2)
        Me.lblSDATE.Name = "lblSDATE"
        Me.lblSDATE.Size = New System.Drawing.Size(124, 28)
        Me.lblSDATE.TabIndex = 65
        Me.lblSDATE.Text = "処理日付 : "
        Me.lblSDATE.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'txtMeisai
        '
        Me.txtMeisai.Font = New System.Drawing.Font("MS UI Gothic", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMeisai.Location = New System.Drawing.Point(189, 346)
        Me.txtMeisai.Margin = New System.Windows.Forms.Padding(0, 3, 0, 3)
        Me.txtMeisai.MaxLength = 3
        Me.txtMeisai.Name = "txtMeisai"
        Me.txtMeisai.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.hankaku
        Me.txtMeisai.NnsDecimal = 0
        Me.txtMeisai.NnsDefault = ""
        Me.txtMeisai.NnsErrValue = False
        Me.txtMeisai.NnsExitCheck = True
        Me.txtMeisai.NnsFormat = ""
        Me.txtMeisai.NnsMaxByte = 3
        Me.txtMeisai.NnsMaxValue = New Decimal(New Integer() {999, 0, 0, 0})
        Me.txtMeisai.NnsMinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtMeisai.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.hankaku
        Me.txtMeisai.NnsMsg = ""
        Me.txtMeisai.NnsNextFocus = True
        Me.txtMeisai.NnsOnlyChar = ""
        Me.txtMeisai.NnsSelAll = True
        Me.txtMeisai.Nnsﾏｲﾅｽ = False
        Me.txtMeisai.Size = New System.Drawing.Size(138, 28)
        Me.txtMeisai.TabIndex = 4
        Me.txtMeisai.Tag = "154"
        Me.txtMeisai.Text = "9999/88/77"
        Me.txtMeisai.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblMeisai
        '
        Me.lblMeisai.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblMeisai.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMeisai.Location = New System.Drawing.Point(65, 346)
        Me.lblMeisai.Margin = New System.Windows.Forms.Padding(3, 2, 0, 2)
        Me.lblMeisai.Name = "lblMeisai"
        Me.lblMeisai.Size = New System.Drawing.Size(124, 28)
        Me.lblMeisai.TabIndex = 67
        Me.lblMeisai.Text = "明細開始行 : "
        Me.lblMeisai.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'NgCountLabel
        '
        Me.NgCountLabel.BackColor = System.Drawing.Color.White
        Me.NgCountLabel.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.NgCountLabel.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.NgCountLabel.ForeColor = System.Drawing.Color.Red
        Me.NgCountLabel.Location = New System.Drawing.Point(517, 462)
        Me.NgCountLabel.Name = "NgCountLabel"
        Me.NgCountLabel.Size = New System.Drawing.Size(124, 28)
        Me.NgCountLabel.TabIndex = 72
        Me.NgCountLabel.Text = "　"
        Me.NgCountLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label14.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(333, 462)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(184, 28)
        Me.Label14.TabIndex = 71
        Me.Label14.Text = "エラー件数 : "
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'SalesCsvImportForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.NgCountLabel)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.txtMeisai)
        Me.Controls.Add(Me.lblMeisai)
        Me.Controls.Add(Me.txtSDATE)
        Me.Controls.Add(Me.lblSDATE)
        Me.Controls.Add(Me.txtREGNO)
        Me.Controls.Add(Me.lblREGNO)
        Me.Controls.Add(Me.CboTENPO)
        Me.Controls.Add(Me.txtTENPO)
        Me.Controls.Add(Me.lblTenpoNM)
        Me.Controls.Add(Me.lblTenpo)
        Me.Controls.Add(Me.txtOK_File)
        Me.Controls.Add(Me.lblERR_Memo)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.txtNG_File)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtRead_File)
        Me.Controls.Add(Me.lblTouroku_Co)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.lblSyori_Co)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblOKNG_Co)
        Me.Controls.Add(Me.OkCountLabel)
        Me.Controls.Add(Me.lblRead_Co)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.lbl処理区分)
        Me.Controls.Add(Me.CntHP)
        Me.Controls.Add(Me.lblMemo1)
        Me.Controls.Add(Me.CntFP)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.Name = "SalesCsvImportForm"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "H0596OH商品CSV取込"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
