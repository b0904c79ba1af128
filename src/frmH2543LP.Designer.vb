Partial Class frmH2543LP
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.CntFP = New cntFkeyPanel.cntFkeyPanel()
        Me.CntHP = New cntHaedPanel.cntHeadPanel()
        Me.lblPrinter = New System.Windows.Forms.Label()
        Me.lblPrnTitle = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.rbn_品番 = New System.Windows.Forms.RadioButton()
        Me.rbn_商品コード = New System.Windows.Forms.RadioButton()
        Me.lbl出力単位 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txt売上期間 = New NnsTextBox.NnsTextBox()
        Me.lbl売上期間 = New System.Windows.Forms.Label()
        Me.lbl選択件数_品番 = New System.Windows.Forms.Label()
        Me.btn選択_品番 = New System.Windows.Forms.Button()
        Me.lbl品番 = New System.Windows.Forms.Label()
        Me.lbl選択件数_店舗 = New System.Windows.Forms.Label()
        Me.btn選択_店舗 = New System.Windows.Forms.Button()
        Me.lbl店舗 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.rbn_在庫なし = New System.Windows.Forms.RadioButton()
        Me.rbn_在庫あり = New System.Windows.Forms.RadioButton()
        Me.rbn_すべて = New System.Windows.Forms.RadioButton()
        Me.lbl出力対象 = New System.Windows.Forms.Label()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'CntFP
        '
        Me.CntFP.Location = New System.Drawing.Point(0, 616)
        Me.CntFP.Name = "CntFP"
        Me.CntFP.Size = New System.Drawing.Size(1012, 100)
        Me.CntFP.TabIndex = 4
        Me.CntFP.TabStop = False
        '
        'CntHP
        '
        Me.CntHP.Location = New System.Drawing.Point(0, -4)
        Me.CntHP.Name = "CntHP"
        Me.CntHP.Size = New System.Drawing.Size(1012, 96)
        Me.CntHP.TabIndex = 0
        Me.CntHP.TabStop = False
        '
        'lblPrinter
        '
        Me.lblPrinter.BackColor = System.Drawing.Color.LightGreen
        Me.lblPrinter.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPrinter.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrinter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrinter.Location = New System.Drawing.Point(68, 44)
        Me.lblPrinter.Name = "lblPrinter"
        Me.lblPrinter.Size = New System.Drawing.Size(192, 16)
        Me.lblPrinter.TabIndex = 28
        Me.lblPrinter.Text = "NowPrinterName"
        '
        'lblPrnTitle
        '
        Me.lblPrnTitle.BackColor = System.Drawing.Color.LightGreen
        Me.lblPrnTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPrnTitle.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblPrnTitle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrnTitle.Location = New System.Drawing.Point(8, 44)
        Me.lblPrnTitle.Name = "lblPrnTitle"
        Me.lblPrnTitle.Size = New System.Drawing.Size(68, 16)
        Me.lblPrnTitle.TabIndex = 29
        Me.lblPrnTitle.Text = "ﾌﾟﾘﾝﾀｰ:"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.rbn_品番)
        Me.GroupBox2.Controls.Add(Me.rbn_商品コード)
        Me.GroupBox2.Location = New System.Drawing.Point(414, 317)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(399, 46)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        '
        'rbn_品番
        '
        Me.rbn_品番.AutoSize = True
        Me.rbn_品番.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_品番.Location = New System.Drawing.Point(239, 13)
        Me.rbn_品番.Name = "rbn_品番"
        Me.rbn_品番.Size = New System.Drawing.Size(100, 28)
        Me.rbn_品番.TabIndex = 1
        Me.rbn_品番.TabStop = True
        Me.rbn_品番.Text = "品番別"
        Me.rbn_品番.UseVisualStyleBackColor = True
        '
        'rbn_商品コード
        '
        Me.rbn_商品コード.AutoSize = True
        Me.rbn_商品コード.Checked = True
        Me.rbn_商品コード.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_商品コード.Location = New System.Drawing.Point(28, 13)
        Me.rbn_商品コード.Name = "rbn_商品コード"
        Me.rbn_商品コード.Size = New System.Drawing.Size(172, 28)
        Me.rbn_商品コード.TabIndex = 0
        Me.rbn_商品コード.TabStop = True
        Me.rbn_商品コード.Text = "商品コード別"
        Me.rbn_商品コード.UseVisualStyleBackColor = True
        '
        'lbl出力単位
        '
        Me.lbl出力単位.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl出力単位.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl出力単位.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl出力単位.Location = New System.Drawing.Point(202, 323)
        Me.lbl出力単位.Name = "lbl出力単位"
        Me.lbl出力単位.Size = New System.Drawing.Size(206, 40)
        Me.lbl出力単位.TabIndex = 7
        Me.lbl出力単位.Text = "出力単位:"
        Me.lbl出力単位.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label3.Location = New System.Drawing.Point(569, 244)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 27)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "～"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txt売上期間
        '
        Me.txt売上期間.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt売上期間.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txt売上期間.Location = New System.Drawing.Point(597, 242)
        Me.txt売上期間.MaxLength = 10
        Me.txt売上期間.Name = "txt売上期間"
        Me.txt売上期間.NnsCharMode = NnsTextBox.NnsTextBox.CHAR_MODE.configurable
        Me.txt売上期間.NnsDecimal = 0
        Me.txt売上期間.NnsDefault = ""
        Me.txt売上期間.NnsErrValue = False
        Me.txt売上期間.NnsExitCheck = True
        Me.txt売上期間.NnsFormat = "0000/00/00"
        Me.txt売上期間.NnsMaxByte = 32767
        Me.txt売上期間.NnsMaxValue = New Decimal(New Integer() {99999999, 0, 0, 0})
        Me.txt売上期間.NnsMinValue = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txt売上期間.NnsMode = NnsTextBox.NnsTextBox.USE_MODE.NUMBER
        Me.txt売上期間.NnsMsg = "入力の日付が正しくありません"
        Me.txt売上期間.NnsNextFocus = True
        Me.txt売上期間.NnsOnlyChar = ""
        Me.txt売上期間.NnsSelAll = True
        Me.txt売上期間.Nnsﾏｲﾅｽ = False
        Me.txt売上期間.Size = New System.Drawing.Size(162, 31)
        Me.txt売上期間.TabIndex = 6
        Me.txt売上期間.Tag = "9"
        Me.txt売上期間.Text = "9999/99/99"
        Me.txt売上期間.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbl売上期間
        '
        Me.lbl売上期間.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl売上期間.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl売上期間.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl売上期間.Location = New System.Drawing.Point(202, 237)
        Me.lbl売上期間.Name = "lbl売上期間"
        Me.lbl売上期間.Size = New System.Drawing.Size(206, 40)
        Me.lbl売上期間.TabIndex = 3
        Me.lbl売上期間.Text = "売上期間*:"
        Me.lbl売上期間.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl選択件数_品番
        '
        Me.lbl選択件数_品番.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lbl選択件数_品番.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl選択件数_品番.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl選択件数_品番.Location = New System.Drawing.Point(523, 409)
        Me.lbl選択件数_品番.Name = "lbl選択件数_品番"
        Me.lbl選択件数_品番.Size = New System.Drawing.Size(121, 40)
        Me.lbl選択件数_品番.TabIndex = 11
        Me.lbl選択件数_品番.Text = "999件"
        Me.lbl選択件数_品番.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn選択_品番
        '
        Me.btn選択_品番.BackColor = System.Drawing.SystemColors.Control
        Me.btn選択_品番.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn選択_品番.Location = New System.Drawing.Point(412, 409)
        Me.btn選択_品番.Name = "btn選択_品番"
        Me.btn選択_品番.Size = New System.Drawing.Size(107, 40)
        Me.btn選択_品番.TabIndex = 10
        Me.btn選択_品番.Tag = "8"
        Me.btn選択_品番.Text = "選択"
        Me.btn選択_品番.UseVisualStyleBackColor = False
        '
        'lbl品番
        '
        Me.lbl品番.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl品番.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl品番.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl品番.Location = New System.Drawing.Point(202, 409)
        Me.lbl品番.Name = "lbl品番"
        Me.lbl品番.Size = New System.Drawing.Size(206, 40)
        Me.lbl品番.TabIndex = 9
        Me.lbl品番.Text = "品番:"
        Me.lbl品番.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lbl選択件数_店舗
        '
        Me.lbl選択件数_店舗.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.lbl選択件数_店舗.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl選択件数_店舗.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl選択件数_店舗.Location = New System.Drawing.Point(523, 147)
        Me.lbl選択件数_店舗.Name = "lbl選択件数_店舗"
        Me.lbl選択件数_店舗.Size = New System.Drawing.Size(121, 40)
        Me.lbl選択件数_店舗.TabIndex = 2
        Me.lbl選択件数_店舗.Text = "999件"
        Me.lbl選択件数_店舗.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btn選択_店舗
        '
        Me.btn選択_店舗.BackColor = System.Drawing.SystemColors.Control
        Me.btn選択_店舗.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btn選択_店舗.Location = New System.Drawing.Point(412, 147)
        Me.btn選択_店舗.Name = "btn選択_店舗"
        Me.btn選択_店舗.Size = New System.Drawing.Size(107, 40)
        Me.btn選択_店舗.TabIndex = 1
        Me.btn選択_店舗.Tag = "8"
        Me.btn選択_店舗.Text = "選択"
        Me.btn選択_店舗.UseVisualStyleBackColor = False
        '
        'lbl店舗
        '
        Me.lbl店舗.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl店舗.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl店舗.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl店舗.Location = New System.Drawing.Point(202, 147)
        Me.lbl店舗.Name = "lbl店舗"
        Me.lbl店舗.Size = New System.Drawing.Size(206, 40)
        Me.lbl店舗.TabIndex = 0
        Me.lbl店舗.Text = "店舗:"
        Me.lbl店舗.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label1.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Label1.Location = New System.Drawing.Point(412, 244)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(152, 29)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "初回投入日"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.rbn_在庫なし)
        Me.GroupBox1.Controls.Add(Me.rbn_在庫あり)
        Me.GroupBox1.Controls.Add(Me.rbn_すべて)
        Me.GroupBox1.Location = New System.Drawing.Point(414, 487)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(483, 46)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        '
        'rbn_在庫なし
        '
        Me.rbn_在庫なし.AutoSize = True
        Me.rbn_在庫なし.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_在庫なし.Location = New System.Drawing.Point(185, 13)
        Me.rbn_在庫なし.Name = "rbn_在庫なし"
        Me.rbn_在庫なし.Size = New System.Drawing.Size(124, 28)
        Me.rbn_在庫なし.TabIndex = 1
        Me.rbn_在庫なし.Text = "在庫なし"
        Me.rbn_在庫なし.UseVisualStyleBackColor = True
        '
        'rbn_在庫あり
        '
        Me.rbn_在庫あり.AutoSize = True
        Me.rbn_在庫あり.Checked = True
        Me.rbn_在庫あり.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_在庫あり.Location = New System.Drawing.Point(28, 13)
        Me.rbn_在庫あり.Name = "rbn_在庫あり"
        Me.rbn_在庫あり.Size = New System.Drawing.Size(124, 28)
        Me.rbn_在庫あり.TabIndex = 0
        Me.rbn_在庫あり.TabStop = True
        Me.rbn_在庫あり.Text = "在庫あり"
        Me.rbn_在庫あり.UseVisualStyleBackColor = True
        '
        'rbn_すべて
        '
        Me.rbn_すべて.AutoSize = True
        Me.rbn_すべて.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rbn_すべて.Location = New System.Drawing.Point(346, 13)
        Me.rbn_すべて.Name = "rbn_すべて"
        Me.rbn_すべて.Size = New System.Drawing.Size(100, 28)
        Me.rbn_すべて.TabIndex = 2
        Me.rbn_すべて.Text = "すべて"
        Me.rbn_すべて.UseVisualStyleBackColor = True
        '
        'lbl出力対象
        '
        Me.lbl出力対象.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lbl出力対象.Font = New System.Drawing.Font("ＭＳ ゴシック", 18.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lbl出力対象.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lbl出力対象.Location = New System.Drawing.Point(202, 493)
        Me.lbl出力対象.Name = "lbl出力対象"
        Me.lbl出力対象.Size = New System.Drawing.Size(206, 40)
        Me.lbl出力対象.TabIndex = 12
        Me.lbl出力対象.Text = "出力対象:"
        Me.lbl出力対象.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'frmH2543LP
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1013, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.lbl出力対象)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lbl選択件数_店舗)
        Me.Controls.Add(Me.btn選択_店舗)
        Me.Controls.Add(Me.lbl店舗)
        Me.Controls.Add(Me.lbl選択件数_品番)
        Me.Controls.Add(Me.btn選択_品番)
        Me.Controls.Add(Me.lbl品番)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txt売上期間)
        Me.Controls.Add(Me.lbl売上期間)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.lbl出力単位)
        Me.Controls.Add(Me.lblPrinter)
        Me.Controls.Add(Me.lblPrnTitle)
        Me.Controls.Add(Me.CntHP)
        Me.Controls.Add(Me.CntFP)
        Me.KeyPreview = True
        Me.Name = "frmH2543LP"
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.Text = "MT2540ファーストセラー"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CntFP As cntFkeyPanel.cntFkeyPanel
    Friend WithEvents CntHP As cntHaedPanel.cntHeadPanel
    Friend WithEvents lblPrinter As System.Windows.Forms.Label
    Friend WithEvents lblPrnTitle As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents rbn_品番 As System.Windows.Forms.RadioButton
    Friend WithEvents rbn_商品コード As System.Windows.Forms.RadioButton
    Friend WithEvents lbl出力単位 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txt売上期間 As NnsTextBox.NnsTextBox
    Friend WithEvents lbl売上期間 As System.Windows.Forms.Label
    Friend WithEvents lbl選択件数_品番 As System.Windows.Forms.Label
    Public WithEvents btn選択_品番 As System.Windows.Forms.Button
    Friend WithEvents lbl品番 As System.Windows.Forms.Label
    Friend WithEvents lbl選択件数_店舗 As System.Windows.Forms.Label

End Class
