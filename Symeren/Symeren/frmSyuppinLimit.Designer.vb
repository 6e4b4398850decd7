Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSyuppinLimit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSyuppinLimit))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.txtSyuppinLimitBigLongLength = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtSyuppinLimitBigShortLength = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtSyuppinLimitBigWeight = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtSyuppinLimitBigTotalLength = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtSyuppinLimitBigLowYen = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtSyuppinLimitLowYen = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.rdoSyuppinLimitTypeStop = New System.Windows.Forms.RadioButton()
        Me.rdoSyuppinLimitTypeWarning = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblSyuppinLimitCount = New System.Windows.Forms.Label()
        Me.btnPutASIN = New System.Windows.Forms.Button()
        Me.btnGetASIN = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label13)
        Me.GroupBox2.Controls.Add(Me.Label12)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.txtSyuppinLimitBigLongLength)
        Me.GroupBox2.Controls.Add(Me.Label10)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtSyuppinLimitBigShortLength)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.txtSyuppinLimitBigWeight)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.txtSyuppinLimitBigTotalLength)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.txtSyuppinLimitBigLowYen)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(26, 145)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(599, 204)
        Me.GroupBox2.TabIndex = 30
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "価格とサイズによる制限"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.Location = New System.Drawing.Point(399, 29)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(60, 15)
        Me.Label13.TabIndex = 34
        Me.Label13.Text = "第2条件"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label12.Location = New System.Drawing.Point(116, 29)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(60, 15)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "第1条件"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(517, 171)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(56, 15)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "cm以上"
        '
        'txtSyuppinLimitBigLongLength
        '
        Me.txtSyuppinLimitBigLongLength.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSyuppinLimitBigLongLength.Location = New System.Drawing.Point(424, 168)
        Me.txtSyuppinLimitBigLongLength.Name = "txtSyuppinLimitBigLongLength"
        Me.txtSyuppinLimitBigLongLength.Size = New System.Drawing.Size(80, 22)
        Me.txtSyuppinLimitBigLongLength.TabIndex = 35
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(323, 171)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(84, 15)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "1番長い辺が"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(517, 134)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(56, 15)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "cm以上"
        '
        'txtSyuppinLimitBigShortLength
        '
        Me.txtSyuppinLimitBigShortLength.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSyuppinLimitBigShortLength.Location = New System.Drawing.Point(424, 131)
        Me.txtSyuppinLimitBigShortLength.Name = "txtSyuppinLimitBigShortLength"
        Me.txtSyuppinLimitBigShortLength.Size = New System.Drawing.Size(80, 22)
        Me.txtSyuppinLimitBigShortLength.TabIndex = 34
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(323, 134)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(84, 15)
        Me.Label8.TabIndex = 24
        Me.Label8.Text = "1番短い辺が"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(517, 99)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 15)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "g以上"
        '
        'txtSyuppinLimitBigWeight
        '
        Me.txtSyuppinLimitBigWeight.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSyuppinLimitBigWeight.Location = New System.Drawing.Point(424, 96)
        Me.txtSyuppinLimitBigWeight.Name = "txtSyuppinLimitBigWeight"
        Me.txtSyuppinLimitBigWeight.Size = New System.Drawing.Size(80, 22)
        Me.txtSyuppinLimitBigWeight.TabIndex = 33
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(323, 99)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(44, 15)
        Me.Label6.TabIndex = 21
        Me.Label6.Text = "重さが"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(517, 62)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(56, 15)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "cm以上"
        '
        'txtSyuppinLimitBigTotalLength
        '
        Me.txtSyuppinLimitBigTotalLength.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSyuppinLimitBigTotalLength.Location = New System.Drawing.Point(424, 59)
        Me.txtSyuppinLimitBigTotalLength.Name = "txtSyuppinLimitBigTotalLength"
        Me.txtSyuppinLimitBigTotalLength.Size = New System.Drawing.Size(80, 22)
        Me.txtSyuppinLimitBigTotalLength.TabIndex = 32
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(323, 62)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 15)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "3辺の合計が"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(229, 62)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 15)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "円未満"
        '
        'txtSyuppinLimitBigLowYen
        '
        Me.txtSyuppinLimitBigLowYen.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSyuppinLimitBigLowYen.Location = New System.Drawing.Point(143, 59)
        Me.txtSyuppinLimitBigLowYen.Name = "txtSyuppinLimitBigLowYen"
        Me.txtSyuppinLimitBigLowYen.Size = New System.Drawing.Size(80, 22)
        Me.txtSyuppinLimitBigLowYen.TabIndex = 31
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(23, 62)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(113, 15)
        Me.Label1.TabIndex = 15
        Me.Label1.Text = "可を除く最安値が"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.txtSyuppinLimitLowYen)
        Me.GroupBox1.Controls.Add(Me.Label15)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(26, 65)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(599, 67)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "価格による制限"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label14.Location = New System.Drawing.Point(229, 31)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(52, 15)
        Me.Label14.TabIndex = 20
        Me.Label14.Text = "円未満"
        '
        'txtSyuppinLimitLowYen
        '
        Me.txtSyuppinLimitLowYen.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtSyuppinLimitLowYen.Location = New System.Drawing.Point(143, 28)
        Me.txtSyuppinLimitLowYen.Name = "txtSyuppinLimitLowYen"
        Me.txtSyuppinLimitLowYen.Size = New System.Drawing.Size(80, 22)
        Me.txtSyuppinLimitLowYen.TabIndex = 21
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label15.Location = New System.Drawing.Point(23, 31)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(113, 15)
        Me.Label15.TabIndex = 18
        Me.Label15.Text = "可を除く最安値が"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.GroupBox2)
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.Controls.Add(Me.rdoSyuppinLimitTypeStop)
        Me.GroupBox3.Controls.Add(Me.rdoSyuppinLimitTypeWarning)
        Me.GroupBox3.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(20, 15)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(645, 372)
        Me.GroupBox3.TabIndex = 10
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "条件による制限"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(23, 32)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(140, 15)
        Me.Label11.TabIndex = 35
        Me.Label11.Text = "条件を満たした場合に"
        '
        'rdoSyuppinLimitTypeStop
        '
        Me.rdoSyuppinLimitTypeStop.AutoSize = True
        Me.rdoSyuppinLimitTypeStop.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSyuppinLimitTypeStop.Location = New System.Drawing.Point(285, 30)
        Me.rdoSyuppinLimitTypeStop.Name = "rdoSyuppinLimitTypeStop"
        Me.rdoSyuppinLimitTypeStop.Size = New System.Drawing.Size(120, 19)
        Me.rdoSyuppinLimitTypeStop.TabIndex = 12
        Me.rdoSyuppinLimitTypeStop.TabStop = True
        Me.rdoSyuppinLimitTypeStop.Text = "出品を禁止する"
        Me.rdoSyuppinLimitTypeStop.UseVisualStyleBackColor = True
        '
        'rdoSyuppinLimitTypeWarning
        '
        Me.rdoSyuppinLimitTypeWarning.AutoSize = True
        Me.rdoSyuppinLimitTypeWarning.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rdoSyuppinLimitTypeWarning.Location = New System.Drawing.Point(179, 30)
        Me.rdoSyuppinLimitTypeWarning.Name = "rdoSyuppinLimitTypeWarning"
        Me.rdoSyuppinLimitTypeWarning.Size = New System.Drawing.Size(94, 19)
        Me.rdoSyuppinLimitTypeWarning.TabIndex = 11
        Me.rdoSyuppinLimitTypeWarning.TabStop = True
        Me.rdoSyuppinLimitTypeWarning.Text = "警告を出す"
        Me.rdoSyuppinLimitTypeWarning.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblSyuppinLimitCount)
        Me.GroupBox4.Controls.Add(Me.btnPutASIN)
        Me.GroupBox4.Controls.Add(Me.btnGetASIN)
        Me.GroupBox4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(20, 403)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(645, 86)
        Me.GroupBox4.TabIndex = 11
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "ASINによる制限"
        '
        'lblSyuppinLimitCount
        '
        Me.lblSyuppinLimitCount.AutoSize = True
        Me.lblSyuppinLimitCount.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblSyuppinLimitCount.Location = New System.Drawing.Point(247, 40)
        Me.lblSyuppinLimitCount.Name = "lblSyuppinLimitCount"
        Me.lblSyuppinLimitCount.Size = New System.Drawing.Size(79, 15)
        Me.lblSyuppinLimitCount.TabIndex = 34
        Me.lblSyuppinLimitCount.Text = "現在の件数"
        '
        'btnPutASIN
        '
        Me.btnPutASIN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPutASIN.Location = New System.Drawing.Point(403, 30)
        Me.btnPutASIN.Name = "btnPutASIN"
        Me.btnPutASIN.Size = New System.Drawing.Size(171, 34)
        Me.btnPutASIN.TabIndex = 1
        Me.btnPutASIN.Text = "禁止リストの書き出し"
        Me.btnPutASIN.UseVisualStyleBackColor = True
        '
        'btnGetASIN
        '
        Me.btnGetASIN.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnGetASIN.Location = New System.Drawing.Point(52, 30)
        Me.btnGetASIN.Name = "btnGetASIN"
        Me.btnGetASIN.Size = New System.Drawing.Size(171, 34)
        Me.btnGetASIN.TabIndex = 0
        Me.btnGetASIN.Text = "禁止リストの読み込み"
        Me.btnGetASIN.UseVisualStyleBackColor = True
        '
        'frmSyuppinLimit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(684, 515)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSyuppinLimit"
        Me.Text = "出品制限"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label9 As Label
    Friend WithEvents txtSyuppinLimitBigLongLength As TextBox
    Friend WithEvents Label10 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents txtSyuppinLimitBigShortLength As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents txtSyuppinLimitBigWeight As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents txtSyuppinLimitBigTotalLength As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txtSyuppinLimitBigLowYen As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label14 As Label
    Friend WithEvents txtSyuppinLimitLowYen As TextBox
    Friend WithEvents Label15 As Label
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents Label11 As Label
    Friend WithEvents rdoSyuppinLimitTypeStop As RadioButton
    Friend WithEvents rdoSyuppinLimitTypeWarning As RadioButton
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents btnGetASIN As Button
    Friend WithEvents btnPutASIN As Button
    Friend WithEvents lblSyuppinLimitCount As Label
End Class
End Namespace
