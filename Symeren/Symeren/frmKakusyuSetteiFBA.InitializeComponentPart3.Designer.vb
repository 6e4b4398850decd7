Namespace Symeren
Partial Public Class frmKakusyuSetteiFBA
    Inherits System.Windows.Forms.Form

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart3()
        Me.grpChgPrice2.Controls.Add(Me.Label45)
        Me.grpChgPrice2.Controls.Add(Me.txtCollectNew)
        Me.grpChgPrice2.Controls.Add(Me.Label54)
        Me.grpChgPrice2.Controls.Add(Me.txtUsedNew)
        Me.grpChgPrice2.Controls.Add(Me.Label59)
        Me.grpChgPrice2.Controls.Add(Me.Label64)
        Me.grpChgPrice2.Controls.Add(Me.Label68)
        Me.grpChgPrice2.Controls.Add(Me.cmbOnlyOnePrice)
        Me.grpChgPrice2.Controls.Add(Me.Label71)
        Me.grpChgPrice2.Controls.Add(Me.txtReSell)
        Me.grpChgPrice2.Controls.Add(Me.Label72)
        Me.grpChgPrice2.Controls.Add(Me.Label73)
        Me.grpChgPrice2.Controls.Add(Me.Label69)
        Me.grpChgPrice2.Controls.Add(Me.Label26)
        Me.grpChgPrice2.Controls.Add(Me.Label43)
        Me.grpChgPrice2.Controls.Add(Me.Label44)
        Me.grpChgPrice2.Controls.Add(Me.txtCollectFunny)
        Me.grpChgPrice2.Controls.Add(Me.Label51)
        Me.grpChgPrice2.Controls.Add(Me.txtCollectGood)
        Me.grpChgPrice2.Controls.Add(Me.Label52)
        Me.grpChgPrice2.Controls.Add(Me.txtCollectVeryGood)
        Me.grpChgPrice2.Controls.Add(Me.Label53)
        Me.grpChgPrice2.Controls.Add(Me.txtNew)
        Me.grpChgPrice2.Controls.Add(Me.Label55)
        Me.grpChgPrice2.Controls.Add(Me.txtUsedFunny)
        Me.grpChgPrice2.Controls.Add(Me.Label56)
        Me.grpChgPrice2.Controls.Add(Me.txtUsedGood)
        Me.grpChgPrice2.Controls.Add(Me.Label57)
        Me.grpChgPrice2.Controls.Add(Me.txtUsedVeryGood)
        Me.grpChgPrice2.Controls.Add(Me.Label58)
        Me.grpChgPrice2.Controls.Add(Me.Label60)
        Me.grpChgPrice2.Controls.Add(Me.Label61)
        Me.grpChgPrice2.Controls.Add(Me.Label62)
        Me.grpChgPrice2.Controls.Add(Me.Label63)
        Me.grpChgPrice2.Controls.Add(Me.Label65)
        Me.grpChgPrice2.Controls.Add(Me.Label66)
        Me.grpChgPrice2.Controls.Add(Me.Label67)
        Me.grpChgPrice2.Controls.Add(Me.Label18)
        Me.grpChgPrice2.Controls.Add(Me.Label21)
        Me.grpChgPrice2.Controls.Add(Me.Label15)
        Me.grpChgPrice2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpChgPrice2.Location = New System.Drawing.Point(8, 172)
        Me.grpChgPrice2.Name = "grpChgPrice2"
        Me.grpChgPrice2.Size = New System.Drawing.Size(612, 340)
        Me.grpChgPrice2.TabIndex = 0
        Me.grpChgPrice2.TabStop = False
        Me.grpChgPrice2.Text = "  [状況別動作設定１]  "
        '
        'Label46
        '
        Me.Label46.BackColor = System.Drawing.Color.Transparent
        Me.Label46.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label46.ForeColor = System.Drawing.Color.Black
        Me.Label46.Location = New System.Drawing.Point(291, 106)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(24, 23)
        Me.Label46.TabIndex = 59
        Me.Label46.Text = "％"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label47
        '
        Me.Label47.BackColor = System.Drawing.Color.Transparent
        Me.Label47.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label47.ForeColor = System.Drawing.Color.Black
        Me.Label47.Location = New System.Drawing.Point(291, 202)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(24, 23)
        Me.Label47.TabIndex = 63
        Me.Label47.Text = "％"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label48
        '
        Me.Label48.BackColor = System.Drawing.Color.Transparent
        Me.Label48.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label48.ForeColor = System.Drawing.Color.Black
        Me.Label48.Location = New System.Drawing.Point(291, 178)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(24, 23)
        Me.Label48.TabIndex = 62
        Me.Label48.Text = "％"
        Me.Label48.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label49
        '
        Me.Label49.BackColor = System.Drawing.Color.Transparent
        Me.Label49.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label49.ForeColor = System.Drawing.Color.Black
        Me.Label49.Location = New System.Drawing.Point(291, 154)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(24, 23)
        Me.Label49.TabIndex = 61
        Me.Label49.Text = "％"
        Me.Label49.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label50
        '
        Me.Label50.BackColor = System.Drawing.Color.Transparent
        Me.Label50.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label50.ForeColor = System.Drawing.Color.Black
        Me.Label50.Location = New System.Drawing.Point(291, 130)
        Me.Label50.Name = "Label50"
        Me.Label50.Size = New System.Drawing.Size(24, 23)
        Me.Label50.TabIndex = 60
        Me.Label50.Text = "％"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label45
        '
        Me.Label45.BackColor = System.Drawing.Color.Transparent
        Me.Label45.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label45.ForeColor = System.Drawing.Color.Black
        Me.Label45.Location = New System.Drawing.Point(587, 105)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(24, 23)
        Me.Label45.TabIndex = 28
        Me.Label45.Text = "％"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCollectNew
        '
        Me.txtCollectNew.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCollectNew.Location = New System.Drawing.Point(535, 105)
        Me.txtCollectNew.Name = "txtCollectNew"
        Me.txtCollectNew.Size = New System.Drawing.Size(49, 22)
        Me.txtCollectNew.TabIndex = 27
        Me.txtCollectNew.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label54
        '
        Me.Label54.BackColor = System.Drawing.Color.Transparent
        Me.Label54.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.Black
        Me.Label54.Location = New System.Drawing.Point(454, 105)
        Me.Label54.Name = "Label54"
        Me.Label54.Size = New System.Drawing.Size(104, 23)
        Me.Label54.TabIndex = 26
        Me.Label54.Text = "基準単価　Ｘ"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUsedNew
        '
        Me.txtUsedNew.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUsedNew.Location = New System.Drawing.Point(239, 105)
        Me.txtUsedNew.Name = "txtUsedNew"
        Me.txtUsedNew.Size = New System.Drawing.Size(49, 22)
        Me.txtUsedNew.TabIndex = 7
        Me.txtUsedNew.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label59
        '
        Me.Label59.BackColor = System.Drawing.Color.Transparent
        Me.Label59.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label59.ForeColor = System.Drawing.Color.Black
        Me.Label59.Location = New System.Drawing.Point(157, 105)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(104, 23)
        Me.Label59.TabIndex = 6
        Me.Label59.Text = "基準単価　Ｘ"
        Me.Label59.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label64
        '
        Me.Label64.BackColor = System.Drawing.Color.Transparent
        Me.Label64.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label64.ForeColor = System.Drawing.Color.Black
        Me.Label64.Location = New System.Drawing.Point(321, 105)
        Me.Label64.Name = "Label64"
        Me.Label64.Size = New System.Drawing.Size(168, 23)
        Me.Label64.TabIndex = 25
        Me.Label64.Text = "・ほぼ新品（コレクター）"
        Me.Label64.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label68
        '
        Me.Label68.BackColor = System.Drawing.Color.Transparent
        Me.Label68.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label68.ForeColor = System.Drawing.Color.Black
        Me.Label68.Location = New System.Drawing.Point(32, 105)
        Me.Label68.Name = "Label68"
        Me.Label68.Size = New System.Drawing.Size(120, 23)
        Me.Label68.TabIndex = 5
        Me.Label68.Text = "・ほぼ新品（ユーズド）"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbOnlyOnePrice
        '
        Me.cmbOnlyOnePrice.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbOnlyOnePrice.Items.AddRange(New Object() {"0", "500", "1000", "2000", "3000", "4000", "5000", "8000", "10000", "15000", "20000", "30000", "50000"})
        Me.cmbOnlyOnePrice.Location = New System.Drawing.Point(324, 40)
        Me.cmbOnlyOnePrice.Name = "cmbOnlyOnePrice"
        Me.cmbOnlyOnePrice.Size = New System.Drawing.Size(121, 23)
        Me.cmbOnlyOnePrice.TabIndex = 2
        '
        'Label71
        '
        Me.Label71.BackColor = System.Drawing.Color.Transparent
        Me.Label71.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label71.ForeColor = System.Drawing.Color.Black
        Me.Label71.Location = New System.Drawing.Point(587, 201)
        Me.Label71.Name = "Label71"
        Me.Label71.Size = New System.Drawing.Size(24, 23)
        Me.Label71.TabIndex = 44
        Me.Label71.Text = "％"
        Me.Label71.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtReSell
        '
        Me.txtReSell.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtReSell.Location = New System.Drawing.Point(535, 201)
        Me.txtReSell.Name = "txtReSell"
        Me.txtReSell.Size = New System.Drawing.Size(49, 22)
        Me.txtReSell.TabIndex = 43
        Me.txtReSell.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label72
        '
        Me.Label72.BackColor = System.Drawing.Color.Transparent
        Me.Label72.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label72.ForeColor = System.Drawing.Color.Black
        Me.Label72.Location = New System.Drawing.Point(454, 201)
        Me.Label72.Name = "Label72"
        Me.Label72.Size = New System.Drawing.Size(104, 23)
        Me.Label72.TabIndex = 42
        Me.Label72.Text = "基準単価　Ｘ"
        Me.Label72.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label73
        '
        Me.Label73.BackColor = System.Drawing.Color.Transparent
        Me.Label73.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label73.ForeColor = System.Drawing.Color.Black
        Me.Label73.Location = New System.Drawing.Point(321, 201)
        Me.Label73.Name = "Label73"
        Me.Label73.Size = New System.Drawing.Size(168, 23)
        Me.Label73.TabIndex = 41
        Me.Label73.Text = "・再販"
        Me.Label73.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label69
        '
        Me.Label69.BackColor = System.Drawing.Color.Transparent
        Me.Label69.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label69.ForeColor = System.Drawing.Color.Black
        Me.Label69.Location = New System.Drawing.Point(8, 87)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(576, 23)
        Me.Label69.TabIndex = 4
        Me.Label69.Text = "● 　状況２：最安値が新品の場合" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.Label69.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.Color.Transparent
        Me.Label26.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label26.ForeColor = System.Drawing.Color.Black
        Me.Label26.Location = New System.Drawing.Point(587, 177)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(24, 23)
        Me.Label26.TabIndex = 40
        Me.Label26.Text = "％"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label43
        '
        Me.Label43.BackColor = System.Drawing.Color.Transparent
        Me.Label43.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label43.ForeColor = System.Drawing.Color.Black
        Me.Label43.Location = New System.Drawing.Point(587, 153)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(24, 23)
        Me.Label43.TabIndex = 36
        Me.Label43.Text = "％"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.Color.Transparent
        Me.Label44.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label44.ForeColor = System.Drawing.Color.Black
        Me.Label44.Location = New System.Drawing.Point(587, 129)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(24, 23)
        Me.Label44.TabIndex = 32
        Me.Label44.Text = "％"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCollectFunny
        '
        Me.txtCollectFunny.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCollectFunny.Location = New System.Drawing.Point(535, 177)
        Me.txtCollectFunny.Name = "txtCollectFunny"
        Me.txtCollectFunny.Size = New System.Drawing.Size(49, 22)
        Me.txtCollectFunny.TabIndex = 39
        Me.txtCollectFunny.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label51
        '
        Me.Label51.BackColor = System.Drawing.Color.Transparent
        Me.Label51.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label51.ForeColor = System.Drawing.Color.Black
        Me.Label51.Location = New System.Drawing.Point(454, 177)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(104, 23)
        Me.Label51.TabIndex = 38
        Me.Label51.Text = "基準単価　Ｘ"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCollectGood
        '
        Me.txtCollectGood.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCollectGood.Location = New System.Drawing.Point(535, 153)
        Me.txtCollectGood.Name = "txtCollectGood"
        Me.txtCollectGood.Size = New System.Drawing.Size(49, 22)
        Me.txtCollectGood.TabIndex = 35
        Me.txtCollectGood.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label52
        '
        Me.Label52.BackColor = System.Drawing.Color.Transparent
        Me.Label52.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label52.ForeColor = System.Drawing.Color.Black
        Me.Label52.Location = New System.Drawing.Point(454, 153)
        Me.Label52.Name = "Label52"
        Me.Label52.Size = New System.Drawing.Size(104, 23)
        Me.Label52.TabIndex = 34
        Me.Label52.Text = "基準単価　Ｘ"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtCollectVeryGood
        '
        Me.txtCollectVeryGood.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtCollectVeryGood.Location = New System.Drawing.Point(535, 129)
        Me.txtCollectVeryGood.Name = "txtCollectVeryGood"
        Me.txtCollectVeryGood.Size = New System.Drawing.Size(49, 22)
        Me.txtCollectVeryGood.TabIndex = 31
        Me.txtCollectVeryGood.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label53
        '
        Me.Label53.BackColor = System.Drawing.Color.Transparent
        Me.Label53.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.Black
        Me.Label53.Location = New System.Drawing.Point(454, 129)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(104, 23)
        Me.Label53.TabIndex = 30
        Me.Label53.Text = "基準単価　Ｘ"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtNew
        '
        Me.txtNew.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtNew.Location = New System.Drawing.Point(239, 201)
        Me.txtNew.Name = "txtNew"
        Me.txtNew.Size = New System.Drawing.Size(49, 22)
        Me.txtNew.TabIndex = 23
        Me.txtNew.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label55
        '
        Me.Label55.BackColor = System.Drawing.Color.Transparent
        Me.Label55.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.Black
        Me.Label55.Location = New System.Drawing.Point(157, 201)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(104, 23)
        Me.Label55.TabIndex = 22
        Me.Label55.Text = "基準単価　Ｘ"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUsedFunny
        '
        Me.txtUsedFunny.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUsedFunny.Location = New System.Drawing.Point(239, 177)
        Me.txtUsedFunny.Name = "txtUsedFunny"
        Me.txtUsedFunny.Size = New System.Drawing.Size(49, 22)
        Me.txtUsedFunny.TabIndex = 19
        Me.txtUsedFunny.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label56
        '
        Me.Label56.BackColor = System.Drawing.Color.Transparent
        Me.Label56.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.Black
        Me.Label56.Location = New System.Drawing.Point(157, 177)
        Me.Label56.Name = "Label56"
        Me.Label56.Size = New System.Drawing.Size(104, 23)
        Me.Label56.TabIndex = 18
        Me.Label56.Text = "基準単価　Ｘ"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUsedGood
        '
        Me.txtUsedGood.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUsedGood.Location = New System.Drawing.Point(239, 153)
        Me.txtUsedGood.Name = "txtUsedGood"
        Me.txtUsedGood.Size = New System.Drawing.Size(49, 22)
        Me.txtUsedGood.TabIndex = 15
        Me.txtUsedGood.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label57
        '
        Me.Label57.BackColor = System.Drawing.Color.Transparent
        Me.Label57.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label57.ForeColor = System.Drawing.Color.Black
        Me.Label57.Location = New System.Drawing.Point(157, 153)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(104, 23)
        Me.Label57.TabIndex = 14
        Me.Label57.Text = "基準単価　Ｘ"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUsedVeryGood
        '
        Me.txtUsedVeryGood.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtUsedVeryGood.Location = New System.Drawing.Point(239, 129)
        Me.txtUsedVeryGood.Name = "txtUsedVeryGood"
        Me.txtUsedVeryGood.Size = New System.Drawing.Size(49, 22)
        Me.txtUsedVeryGood.TabIndex = 11
        Me.txtUsedVeryGood.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label58
        '
        Me.Label58.BackColor = System.Drawing.Color.Transparent
        Me.Label58.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label58.ForeColor = System.Drawing.Color.Black
        Me.Label58.Location = New System.Drawing.Point(157, 129)
        Me.Label58.Name = "Label58"
        Me.Label58.Size = New System.Drawing.Size(104, 23)
        Me.Label58.TabIndex = 10
        Me.Label58.Text = "基準単価　Ｘ"
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label60
        '
        Me.Label60.BackColor = System.Drawing.Color.Transparent
        Me.Label60.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label60.ForeColor = System.Drawing.Color.Black
        Me.Label60.Location = New System.Drawing.Point(32, 201)
        Me.Label60.Name = "Label60"
        Me.Label60.Size = New System.Drawing.Size(112, 23)
        Me.Label60.TabIndex = 21
        Me.Label60.Text = "・新品"
        Me.Label60.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label61
        '
        Me.Label61.BackColor = System.Drawing.Color.Transparent
        Me.Label61.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label61.ForeColor = System.Drawing.Color.Black
        Me.Label61.Location = New System.Drawing.Point(321, 177)
        Me.Label61.Name = "Label61"
        Me.Label61.Size = New System.Drawing.Size(168, 23)
        Me.Label61.TabIndex = 37
        Me.Label61.Text = "・可（コレクター）"
        Me.Label61.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label62
        '
        Me.Label62.BackColor = System.Drawing.Color.Transparent
        Me.Label62.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label62.ForeColor = System.Drawing.Color.Black
        Me.Label62.Location = New System.Drawing.Point(321, 153)
        Me.Label62.Name = "Label62"
        Me.Label62.Size = New System.Drawing.Size(168, 23)
        Me.Label62.TabIndex = 33
        Me.Label62.Text = "・良い（コレクター）"
        Me.Label62.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label63
        '
        Me.Label63.BackColor = System.Drawing.Color.Transparent
        Me.Label63.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label63.ForeColor = System.Drawing.Color.Black
        Me.Label63.Location = New System.Drawing.Point(321, 129)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(143, 23)
        Me.Label63.TabIndex = 29
        Me.Label63.Text = "・非常に良い（コレクター）"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label65
        '
        Me.Label65.BackColor = System.Drawing.Color.Transparent
        Me.Label65.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label65.ForeColor = System.Drawing.Color.Black
        Me.Label65.Location = New System.Drawing.Point(32, 177)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(112, 23)
        Me.Label65.TabIndex = 17
        Me.Label65.Text = "・可（ユーズド）"
        Me.Label65.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label66
        '
        Me.Label66.BackColor = System.Drawing.Color.Transparent
        Me.Label66.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label66.ForeColor = System.Drawing.Color.Black
        Me.Label66.Location = New System.Drawing.Point(32, 153)
        Me.Label66.Name = "Label66"
        Me.Label66.Size = New System.Drawing.Size(128, 23)
        Me.Label66.TabIndex = 13
        Me.Label66.Text = "・良い（ユーズド）"
        Me.Label66.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label67
        '
        Me.Label67.BackColor = System.Drawing.Color.Transparent
        Me.Label67.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label67.ForeColor = System.Drawing.Color.Black
        Me.Label67.Location = New System.Drawing.Point(32, 129)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(136, 23)
        Me.Label67.TabIndex = 9
        Me.Label67.Text = "・非常に良い（ユーズド）"
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.Color.Transparent
        Me.Label18.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label18.ForeColor = System.Drawing.Color.Black
        Me.Label18.Location = New System.Drawing.Point(444, 40)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(120, 23)
        Me.Label18.TabIndex = 3
        Me.Label18.Text = "円値上げする。"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.Transparent
        Me.Label21.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.Black
        Me.Label21.Location = New System.Drawing.Point(8, 16)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(592, 24)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "● 　状況１：アマゾンに新品在庫がなく、マーケットプレイスにも出品がない場合（オンリー１出品）"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.Color.Transparent
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.Black
        Me.Label15.Location = New System.Drawing.Point(40, 40)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(312, 23)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "動作：オンリー１でない状況からオンリー１になったときに"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'grpStockJudgment
        '
        Me.grpStockJudgment.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpStockJudgment.Controls.Add(Me.rdbStockJudg4)
        Me.grpStockJudgment.Controls.Add(Me.rdbStockJudg5)
        Me.grpStockJudgment.Controls.Add(Me.rdbStockJudg3)
        Me.grpStockJudgment.Controls.Add(Me.rdbStockJudg2)
        Me.grpStockJudgment.Controls.Add(Me.rdbStockJudg1)
        Me.grpStockJudgment.Controls.Add(Me.lblStockJudgment)
        Me.grpStockJudgment.Controls.Add(Me.rdbStockJudg6)
        Me.grpStockJudgment.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.grpStockJudgment.Location = New System.Drawing.Point(8, 12)
        Me.grpStockJudgment.Name = "grpStockJudgment"
        Me.grpStockJudgment.Size = New System.Drawing.Size(612, 131)
        Me.grpStockJudgment.TabIndex = 1
        Me.grpStockJudgment.TabStop = False
        Me.grpStockJudgment.Text = "  [在庫判断]  "
        '
        'rdbStockJudg4
        '
        Me.rdbStockJudg4.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbStockJudg4.Location = New System.Drawing.Point(336, 72)
        Me.rdbStockJudg4.Name = "rdbStockJudg4"
        Me.rdbStockJudg4.Size = New System.Drawing.Size(264, 24)
        Me.rdbStockJudg4.TabIndex = 4
        Me.rdbStockJudg4.Text = "「通常、５～１４日以内に発送」も含む"
        '
        'rdbStockJudg5
        '
        Me.rdbStockJudg5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbStockJudg5.Location = New System.Drawing.Point(66, 94)
        Me.rdbStockJudg5.Name = "rdbStockJudg5"
        Me.rdbStockJudg5.Size = New System.Drawing.Size(264, 24)
        Me.rdbStockJudg5.TabIndex = 5
        Me.rdbStockJudg5.Text = "「通常、４～５日間以内に発送」も含む"
        '
        'rdbStockJudg3
        '
        Me.rdbStockJudg3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbStockJudg3.Location = New System.Drawing.Point(66, 72)
        Me.rdbStockJudg3.Name = "rdbStockJudg3"
        Me.rdbStockJudg3.Size = New System.Drawing.Size(264, 24)
        Me.rdbStockJudg3.TabIndex = 3
        Me.rdbStockJudg3.Text = "「通常、１～３週間以内に発送」も含む"
        '
        'rdbStockJudg2
        '
        Me.rdbStockJudg2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbStockJudg2.Location = New System.Drawing.Point(66, 52)
        Me.rdbStockJudg2.Name = "rdbStockJudg2"
        Me.rdbStockJudg2.Size = New System.Drawing.Size(312, 24)
        Me.rdbStockJudg2.TabIndex = 2
        Me.rdbStockJudg2.Text = "下記の発送期間以上の場合"
        '
        'rdbStockJudg1
        '
        Me.rdbStockJudg1.Checked = True
        Me.rdbStockJudg1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbStockJudg1.Location = New System.Drawing.Point(66, 31)
        Me.rdbStockJudg1.Name = "rdbStockJudg1"
        Me.rdbStockJudg1.Size = New System.Drawing.Size(264, 24)
        Me.rdbStockJudg1.TabIndex = 1
        Me.rdbStockJudg1.TabStop = True
        Me.rdbStockJudg1.Text = "「現在、在庫切れです」のみ"
        '
        'lblStockJudgment
        '
        Me.lblStockJudgment.BackColor = System.Drawing.Color.Transparent
        Me.lblStockJudgment.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblStockJudgment.ForeColor = System.Drawing.Color.Black
        Me.lblStockJudgment.Location = New System.Drawing.Point(24, 11)
        Me.lblStockJudgment.Name = "lblStockJudgment"
        Me.lblStockJudgment.Size = New System.Drawing.Size(200, 23)
        Me.lblStockJudgment.TabIndex = 0
        Me.lblStockJudgment.Text = "アマゾン在庫なしの判断基準"
        Me.lblStockJudgment.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdbStockJudg6
        '
        Me.rdbStockJudg6.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbStockJudg6.Location = New System.Drawing.Point(336, 94)
        Me.rdbStockJudg6.Name = "rdbStockJudg6"
        Me.rdbStockJudg6.Size = New System.Drawing.Size(264, 24)
        Me.rdbStockJudg6.TabIndex = 6
        Me.rdbStockJudg6.Text = "「通常、２～３日以内に発送」も含む"
        '
        'tbpChgPrice3
        '
        Me.tbpChgPrice3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpChgPrice3.Controls.Add(Me.GroupBox8)
        Me.tbpChgPrice3.Controls.Add(Me.GroupBox1)
        Me.tbpChgPrice3.Location = New System.Drawing.Point(4, 23)
        Me.tbpChgPrice3.Name = "tbpChgPrice3"
        Me.tbpChgPrice3.Size = New System.Drawing.Size(728, 536)
        Me.tbpChgPrice3.TabIndex = 6
        Me.tbpChgPrice3.Text = "価格最適化３"
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.btnSaveYobi3)
        Me.GroupBox8.Controls.Add(Me.btnLoadYobi3)
        Me.GroupBox8.Location = New System.Drawing.Point(626, 12)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(97, 121)
        Me.GroupBox8.TabIndex = 7
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "予備エリア"
        Me.GroupBox8.Visible = False
        '
        'btnSaveYobi3
        '
        Me.btnSaveYobi3.Location = New System.Drawing.Point(10, 19)
        Me.btnSaveYobi3.Name = "btnSaveYobi3"
        Me.btnSaveYobi3.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveYobi3.TabIndex = 3
        Me.btnSaveYobi3.Text = "保存"
        Me.btnSaveYobi3.UseVisualStyleBackColor = True
        '
        'btnLoadYobi3
        '
        Me.btnLoadYobi3.Location = New System.Drawing.Point(10, 86)
        Me.btnLoadYobi3.Name = "btnLoadYobi3"
        Me.btnLoadYobi3.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadYobi3.TabIndex = 4
        Me.btnLoadYobi3.Text = "呼び出し"
        Me.btnLoadYobi3.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label101)
        Me.GroupBox1.Controls.Add(Me.Label100)
        Me.GroupBox1.Controls.Add(Me.cmbDeadlineMonthCompetitivePricing)
        Me.GroupBox1.Controls.Add(Me.chkDownConditionOnly)
        Me.GroupBox1.Controls.Add(Me.ComboBox2)
        Me.GroupBox1.Controls.Add(Me.cmbKaYen)
        Me.GroupBox1.Controls.Add(Me.cmbUpConditionOnlyPercent)
        Me.GroupBox1.Controls.Add(Me.cmbP)
        Me.GroupBox1.Controls.Add(Me.cmbEn)
        Me.GroupBox1.Controls.Add(Me.cmbCondition2)
        Me.GroupBox1.Controls.Add(Me.Label80)
        Me.GroupBox1.Controls.Add(Me.Label20)
        Me.GroupBox1.Controls.Add(Me.Label17)
        Me.GroupBox1.Controls.Add(Me.chkUpConditionOnly)
        Me.GroupBox1.Controls.Add(Me.Label10)
        Me.GroupBox1.Controls.Add(Me.chkKaPercent)
        Me.GroupBox1.Controls.Add(Me.Label28)
        Me.GroupBox1.Controls.Add(Me.rdbMatchGood)
        Me.GroupBox1.Controls.Add(Me.cmbExhibitMonth)
        Me.GroupBox1.Controls.Add(Me.Label33)
        Me.GroupBox1.Controls.Add(Me.Label83)
        Me.GroupBox1.Controls.Add(Me.chkKaYen)
        Me.GroupBox1.Controls.Add(Me.rdbMatchVeryGood)
        Me.GroupBox1.Controls.Add(Me.Label70)
        Me.GroupBox1.Controls.Add(Me.Label22)
        Me.GroupBox1.Controls.Add(Me.chkOffEn)
        Me.GroupBox1.Controls.Add(Me.rdbMatchCondition)
        Me.GroupBox1.Controls.Add(Me.Label12)
        Me.GroupBox1.Controls.Add(Me.chkOffP)
        Me.GroupBox1.Controls.Add(Me.rdbMatchTyukoSinpin)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(8, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(612, 490)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "  [状況別動作設定２]  "
        '
        'Label101
        '
        Me.Label101.BackColor = System.Drawing.Color.Transparent
        Me.Label101.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label101.ForeColor = System.Drawing.Color.Black
        Me.Label101.Location = New System.Drawing.Point(292, 452)
        Me.Label101.Name = "Label101"
        Me.Label101.Size = New System.Drawing.Size(333, 23)
        Me.Label101.TabIndex = 71
        Me.Label101.Text = "ヶ月以上の場合「可」を含む最安値金額に改定する。"
        Me.Label101.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label100
        '
        Me.Label100.BackColor = System.Drawing.Color.Transparent
        Me.Label100.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label100.ForeColor = System.Drawing.Color.Black
        Me.Label100.Location = New System.Drawing.Point(89, 454)
        Me.Label100.Name = "Label100"
        Me.Label100.Size = New System.Drawing.Size(83, 23)
        Me.Label100.TabIndex = 70
        Me.Label100.Text = "上記からさらに"
        Me.Label100.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbDeadlineMonthCompetitivePricing
        '
        Me.cmbDeadlineMonthCompetitivePricing.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbDeadlineMonthCompetitivePricing.Items.AddRange(New Object() {"　０", "　１", "　２", "　３", "　４", "　５", "　６", "　８", "１２", "１８", "２４", "３６", "４８", "６０", "１００", "９９９"})
        Me.cmbDeadlineMonthCompetitivePricing.Location = New System.Drawing.Point(172, 454)
        Me.cmbDeadlineMonthCompetitivePricing.Name = "cmbDeadlineMonthCompetitivePricing"
        Me.cmbDeadlineMonthCompetitivePricing.Size = New System.Drawing.Size(121, 23)
        Me.cmbDeadlineMonthCompetitivePricing.TabIndex = 69
        '
        'chkDownConditionOnly
        '
        Me.chkDownConditionOnly.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkDownConditionOnly.Location = New System.Drawing.Point(53, 278)
        Me.chkDownConditionOnly.Name = "chkDownConditionOnly"
        Me.chkDownConditionOnly.Size = New System.Drawing.Size(394, 24)
        Me.chkDownConditionOnly.TabIndex = 68
        Me.chkDownConditionOnly.Text = "自分より下のコンディションしかない場合、現在価格から1%値下げ"
        '
        'ComboBox2
        '
        Me.ComboBox2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ComboBox2.Items.AddRange(New Object() {"0", "0.01", "0.05", "0.1", "0.5", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "-0.01", "-0.05", "-0.1", "-0.2", "-0.3", "-0.5", "-1"})
        Me.ComboBox2.Location = New System.Drawing.Point(164, 372)
        Me.ComboBox2.Name = "ComboBox2"
        Me.ComboBox2.Size = New System.Drawing.Size(56, 23)
        Me.ComboBox2.TabIndex = 5
        '
        'cmbKaYen
        '
        Me.cmbKaYen.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbKaYen.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "100", "150", "200", "300", "400", "500", "1000", "-1", "-2", "-3", "-5", "-10", "-15", "-20", "-30", "-50", "-75", "-100"})
        Me.cmbKaYen.Location = New System.Drawing.Point(165, 348)
        Me.cmbKaYen.Name = "cmbKaYen"
        Me.cmbKaYen.Size = New System.Drawing.Size(56, 23)
        Me.cmbKaYen.TabIndex = 2
        '
        'cmbUpConditionOnlyPercent
        '
        Me.cmbUpConditionOnlyPercent.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbUpConditionOnlyPercent.Items.AddRange(New Object() {"1", "5", "10", "15", "20", "30", "40", "50"})
        Me.cmbUpConditionOnlyPercent.Location = New System.Drawing.Point(353, 252)
        Me.cmbUpConditionOnlyPercent.Name = "cmbUpConditionOnlyPercent"
        Me.cmbUpConditionOnlyPercent.Size = New System.Drawing.Size(56, 23)
        Me.cmbUpConditionOnlyPercent.TabIndex = 65
        '
        'cmbP
        '
        Me.cmbP.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbP.Items.AddRange(New Object() {"0", "0.01", "0.05", "0.1", "0.5", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "-0.01", "-0.05", "-0.1", "-0.2", "-0.3", "-0.5", "-1"})
        Me.cmbP.Location = New System.Drawing.Point(72, 89)
        Me.cmbP.Name = "cmbP"
        Me.cmbP.Size = New System.Drawing.Size(56, 23)
        Me.cmbP.TabIndex = 52
        '
        'cmbEn
        '
        Me.cmbEn.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbEn.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "15", "20", "30", "40", "50", "100", "150", "200", "300", "400", "500", "1000", "-1", "-2", "-3", "-5", "-10", "-15", "-20", "-30", "-50", "-75", "-100"})
        Me.cmbEn.Location = New System.Drawing.Point(71, 62)
        Me.cmbEn.Name = "cmbEn"
        Me.cmbEn.Size = New System.Drawing.Size(56, 23)
        Me.cmbEn.TabIndex = 49
        '
        'cmbCondition2
        '
        Me.cmbCondition2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCondition2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbCondition2.Items.AddRange(New Object() {"最安値", "２番手"})
        Me.cmbCondition2.Location = New System.Drawing.Point(238, 35)
        Me.cmbCondition2.Name = "cmbCondition2"
        Me.cmbCondition2.Size = New System.Drawing.Size(121, 23)
        Me.cmbCondition2.TabIndex = 46
        '
        'Label80
        '
        Me.Label80.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label80.Location = New System.Drawing.Point(414, 252)
        Me.Label80.Name = "Label80"
        Me.Label80.Size = New System.Drawing.Size(47, 23)
        Me.Label80.TabIndex = 67
        Me.Label80.Text = "％引き"
        Me.Label80.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.Color.Transparent
        Me.Label20.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label20.ForeColor = System.Drawing.Color.Black
        Me.Label20.Location = New System.Drawing.Point(23, 325)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(334, 23)
        Me.Label20.TabIndex = 0
        Me.Label20.Text = "● 　状況４：自出品が可で、他出品に可がない場合"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.Color.Transparent
        Me.Label17.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.Label17.ForeColor = System.Drawing.Color.Black
        Me.Label17.Location = New System.Drawing.Point(224, 372)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(83, 23)
        Me.Label17.TabIndex = 6
        Me.Label17.Text = "％引き"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkUpConditionOnly
        '
        Me.chkUpConditionOnly.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkUpConditionOnly.Location = New System.Drawing.Point(53, 253)
        Me.chkUpConditionOnly.Name = "chkUpConditionOnly"
        Me.chkUpConditionOnly.Size = New System.Drawing.Size(306, 24)
        Me.chkUpConditionOnly.TabIndex = 64
        Me.chkUpConditionOnly.Text = "自分より上のコンディションしかない場合、最安値から"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.Black
        Me.Label10.Location = New System.Drawing.Point(292, 426)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(333, 23)
        Me.Label10.TabIndex = 9
        Me.Label10.Text = "ヶ月以上の場合「可」を除く最安値金額に改定する。"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkKaPercent
        '
        Me.chkKaPercent.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkKaPercent.Location = New System.Drawing.Point(51, 373)
        Me.chkKaPercent.Name = "chkKaPercent"
        Me.chkKaPercent.Size = New System.Drawing.Size(118, 24)
        Me.chkKaPercent.TabIndex = 4
        Me.chkKaPercent.Text = "他出品最安値の"
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.Color.Transparent
        Me.Label28.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label28.ForeColor = System.Drawing.Color.Black
        Me.Label28.Location = New System.Drawing.Point(23, 34)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(231, 23)
        Me.Label28.TabIndex = 45
        Me.Label28.Text = "●　 状況３：自出品同一コンディションの"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'rdbMatchGood
        '
        Me.rdbMatchGood.BackColor = System.Drawing.Color.Transparent
        Me.rdbMatchGood.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbMatchGood.Location = New System.Drawing.Point(71, 199)
        Me.rdbMatchGood.Name = "rdbMatchGood"
        Me.rdbMatchGood.Size = New System.Drawing.Size(389, 31)
        Me.rdbMatchGood.TabIndex = 57
        Me.rdbMatchGood.Text = "コンディション「良い」以上を同一とみなす " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "「（新品・再生品・ほぼ新品・非常に良い・良い）・可」の２種類"
        Me.rdbMatchGood.UseVisualStyleBackColor = False
        '
        'cmbExhibitMonth
        '
        Me.cmbExhibitMonth.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbExhibitMonth.Items.AddRange(New Object() {"　０", "　１", "　２", "　３", "　４", "　５", "　６", "　８", "１２", "１８", "２４", "３６", "４８", "６０", "１００", "９９９"})
        Me.cmbExhibitMonth.Location = New System.Drawing.Point(172, 426)
        Me.cmbExhibitMonth.Name = "cmbExhibitMonth"
        Me.cmbExhibitMonth.Size = New System.Drawing.Size(121, 23)
        Me.cmbExhibitMonth.TabIndex = 8
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.Color.Transparent
        Me.Label33.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label33.ForeColor = System.Drawing.Color.Black
        Me.Label33.Location = New System.Drawing.Point(358, 35)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(80, 23)
        Me.Label33.TabIndex = 47
        Me.Label33.Text = "を基準として"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label83
        '
        Me.Label83.BackColor = System.Drawing.Color.Transparent
        Me.Label83.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.Label83.ForeColor = System.Drawing.Color.Black
        Me.Label83.Location = New System.Drawing.Point(226, 349)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(83, 23)
        Me.Label83.TabIndex = 3
        Me.Label83.Text = "円引き"
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkKaYen
        '
        Me.chkKaYen.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkKaYen.Location = New System.Drawing.Point(51, 349)
        Me.chkKaYen.Name = "chkKaYen"
        Me.chkKaYen.Size = New System.Drawing.Size(118, 24)
        Me.chkKaYen.TabIndex = 1
        Me.chkKaYen.Text = "他出品最安値の"
        '
        'rdbMatchVeryGood
        '
        Me.rdbMatchVeryGood.BackColor = System.Drawing.Color.Transparent
        Me.rdbMatchVeryGood.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbMatchVeryGood.Location = New System.Drawing.Point(72, 163)
        Me.rdbMatchVeryGood.Name = "rdbMatchVeryGood"
        Me.rdbMatchVeryGood.Size = New System.Drawing.Size(389, 38)
        Me.rdbMatchVeryGood.TabIndex = 56
        Me.rdbMatchVeryGood.Text = "コンディション「良い」と「非常に良い」を同一とみなす　" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "「新品・再生品・ほぼ新品・（非常に良い・良い）・可」の５種類"
        Me.rdbMatchVeryGood.UseVisualStyleBackColor = False
        '
        'Label70
        '
        Me.Label70.BackColor = System.Drawing.Color.Transparent
        Me.Label70.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label70.ForeColor = System.Drawing.Color.Black
        Me.Label70.Location = New System.Drawing.Point(23, 426)
        Me.Label70.Name = "Label70"
        Me.Label70.Size = New System.Drawing.Size(155, 23)
        Me.Label70.TabIndex = 7
        Me.Label70.Text = "● 　状況５：出品登録から"
        Me.Label70.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label22.Location = New System.Drawing.Point(68, 116)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(45, 13)
        Me.Label22.TabIndex = 54
        Me.Label22.Text = "ただし、"
        '
        'chkOffEn
        '
        Me.chkOffEn.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkOffEn.Location = New System.Drawing.Point(53, 62)
        Me.chkOffEn.Name = "chkOffEn"
        Me.chkOffEn.Size = New System.Drawing.Size(22, 24)
        Me.chkOffEn.TabIndex = 48
        '
        'rdbMatchCondition
        '
        Me.rdbMatchCondition.BackColor = System.Drawing.Color.Transparent
        Me.rdbMatchCondition.Checked = True
        Me.rdbMatchCondition.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbMatchCondition.Location = New System.Drawing.Point(71, 230)
        Me.rdbMatchCondition.Name = "rdbMatchCondition"
        Me.rdbMatchCondition.Size = New System.Drawing.Size(232, 24)
        Me.rdbMatchCondition.TabIndex = 58
        Me.rdbMatchCondition.TabStop = True
        Me.rdbMatchCondition.Text = "コンディション通りに行う"
        Me.rdbMatchCondition.UseVisualStyleBackColor = False
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(136, 89)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(294, 23)
        Me.Label12.TabIndex = 53
        Me.Label12.Text = "％引き（マイナスは値上げ）"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'chkOffP
        '
        Me.chkOffP.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkOffP.Location = New System.Drawing.Point(53, 89)
        Me.chkOffP.Name = "chkOffP"
        Me.chkOffP.Size = New System.Drawing.Size(22, 24)
        Me.chkOffP.TabIndex = 51
        Me.chkOffP.Text = "" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'rdbMatchTyukoSinpin
        '
        Me.rdbMatchTyukoSinpin.BackColor = System.Drawing.Color.Transparent
        Me.rdbMatchTyukoSinpin.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdbMatchTyukoSinpin.Location = New System.Drawing.Point(71, 129)
        Me.rdbMatchTyukoSinpin.Name = "rdbMatchTyukoSinpin"
        Me.rdbMatchTyukoSinpin.Size = New System.Drawing.Size(359, 39)
        Me.rdbMatchTyukoSinpin.TabIndex = 55
        Me.rdbMatchTyukoSinpin.Text = "コンディション「良い」と「非常に良い」と「ほぼ新品」を同一とみなす" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "（中古は可を除く中古最安値に、新品は新品最安値に）"
        Me.rdbMatchTyukoSinpin.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(135, 64)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(182, 23)
        Me.Label9.TabIndex = 50
        Me.Label9.Text = "円引き(マイナスは値上げ）"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tbpChgPrice4
        '
        Me.tbpChgPrice4.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.tbpChgPrice4.Controls.Add(Me.GroupBox10)
        Me.tbpChgPrice4.Controls.Add(Me.GroupBox9)
        Me.tbpChgPrice4.Controls.Add(Me.grpChgPrice3)
        Me.tbpChgPrice4.Location = New System.Drawing.Point(4, 23)
        Me.tbpChgPrice4.Name = "tbpChgPrice4"
        Me.tbpChgPrice4.Padding = New System.Windows.Forms.Padding(3)
        Me.tbpChgPrice4.Size = New System.Drawing.Size(728, 536)
        Me.tbpChgPrice4.TabIndex = 7
        Me.tbpChgPrice4.Text = "価格最適化４"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label92)
        Me.GroupBox10.Controls.Add(Me.cmbBoosterLevel)
        Me.GroupBox10.Controls.Add(Me.Label91)
        Me.GroupBox10.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox10.Location = New System.Drawing.Point(8, 313)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(612, 70)
        Me.GroupBox10.TabIndex = 10
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "  [その他設定]  "
        '
        'Label92
        '
        Me.Label92.BackColor = System.Drawing.Color.Transparent
        Me.Label92.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.Label92.ForeColor = System.Drawing.Color.Black
        Me.Label92.Location = New System.Drawing.Point(281, 21)
        Me.Label92.Name = "Label92"
        Me.Label92.Size = New System.Drawing.Size(298, 23)
        Me.Label92.TabIndex = 7
        Me.Label92.Text = "0は未使用、1以上でブースター機能が有効となります"
        Me.Label92.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'cmbBoosterLevel
        '
        Me.cmbBoosterLevel.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbBoosterLevel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbBoosterLevel.Items.AddRange(New Object() {"0", "1", "2", "3"})
        Me.cmbBoosterLevel.Location = New System.Drawing.Point(183, 21)
        Me.cmbBoosterLevel.Name = "cmbBoosterLevel"
        Me.cmbBoosterLevel.Size = New System.Drawing.Size(83, 23)
        Me.cmbBoosterLevel.TabIndex = 5
        '
        'Label91
        '
        Me.Label91.BackColor = System.Drawing.Color.Transparent
        Me.Label91.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.Label91.ForeColor = System.Drawing.Color.Black
        Me.Label91.Location = New System.Drawing.Point(48, 21)
        Me.Label91.Name = "Label91"
        Me.Label91.Size = New System.Drawing.Size(141, 23)
        Me.Label91.TabIndex = 6
        Me.Label91.Text = "最適化ブースターレベル"
        Me.Label91.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.btnSaveYobi4)
        Me.GroupBox9.Controls.Add(Me.btnLoadYobi4)
        Me.GroupBox9.Location = New System.Drawing.Point(626, 12)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(97, 121)
        Me.GroupBox9.TabIndex = 9
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "予備エリア"
        Me.GroupBox9.Visible = False
        '
        'btnSaveYobi4
        '
        Me.btnSaveYobi4.Location = New System.Drawing.Point(10, 19)
        Me.btnSaveYobi4.Name = "btnSaveYobi4"
        Me.btnSaveYobi4.Size = New System.Drawing.Size(75, 23)
        Me.btnSaveYobi4.TabIndex = 3
        Me.btnSaveYobi4.Text = "保存"
        Me.btnSaveYobi4.UseVisualStyleBackColor = True
        '
        'btnLoadYobi4
        '
        Me.btnLoadYobi4.Location = New System.Drawing.Point(10, 86)
        Me.btnLoadYobi4.Name = "btnLoadYobi4"
        Me.btnLoadYobi4.Size = New System.Drawing.Size(75, 23)
        Me.btnLoadYobi4.TabIndex = 4
        Me.btnLoadYobi4.Text = "呼び出し"
        Me.btnLoadYobi4.UseVisualStyleBackColor = True
        '
        'grpChgPrice3
        '
        Me.grpChgPrice3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.grpChgPrice3.Controls.Add(Me.Label76)
        Me.grpChgPrice3.Controls.Add(Me.Label75)
        Me.grpChgPrice3.Controls.Add(Me.Label24)
        Me.grpChgPrice3.Controls.Add(Me.cmbCartNewPercent)
        Me.grpChgPrice3.Controls.Add(Me.chkCartNewPercent)
        Me.grpChgPrice3.Controls.Add(Me.cmbCartNewYen)
        Me.grpChgPrice3.Controls.Add(Me.chkCartNewYen)
    End Sub

End Class
End Namespace
