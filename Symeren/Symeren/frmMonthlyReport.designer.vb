Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMonthlyReport
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMonthlyReport))
        Me.cmbMonth = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtSouryou = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtKompo = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txtAMP = New System.Windows.Forms.TextBox()
        Me.txtSonota = New System.Windows.Forms.TextBox()
        Me.txtJinken = New System.Windows.Forms.TextBox()
        Me.txtTool = New System.Windows.Forms.TextBox()
        Me.txtKotu = New System.Windows.Forms.TextBox()
        Me.txtKeitai = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnHyoji = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.CellReport1 = New JalvoRia.VBReport.CellReport(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbMonth
        '
        Me.cmbMonth.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbMonth.Location = New System.Drawing.Point(128, 40)
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Size = New System.Drawing.Size(112, 20)
        Me.cmbMonth.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(48, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 23)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "年月選択"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtSouryou)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtKompo)
        Me.GroupBox1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(40, 72)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(272, 120)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "一冊当たり諸経費"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 72)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(96, 24)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "送料"
        '
        'txtSouryou
        '
        Me.txtSouryou.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSouryou.Location = New System.Drawing.Point(136, 72)
        Me.txtSouryou.Name = "txtSouryou"
        Me.txtSouryou.Size = New System.Drawing.Size(104, 20)
        Me.txtSouryou.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "梱包費"
        '
        'txtKompo
        '
        Me.txtKompo.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtKompo.Location = New System.Drawing.Point(136, 32)
        Me.txtKompo.Name = "txtKompo"
        Me.txtKompo.Size = New System.Drawing.Size(104, 20)
        Me.txtKompo.TabIndex = 0
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txtAMP)
        Me.GroupBox2.Controls.Add(Me.txtSonota)
        Me.GroupBox2.Controls.Add(Me.txtJinken)
        Me.GroupBox2.Controls.Add(Me.txtTool)
        Me.GroupBox2.Controls.Add(Me.txtKotu)
        Me.GroupBox2.Controls.Add(Me.txtKeitai)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.Label9)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(352, 80)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(272, 280)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "一ヶ月当たり諸経費"
        '
        'txtAMP
        '
        Me.txtAMP.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtAMP.Location = New System.Drawing.Point(132, 40)
        Me.txtAMP.Name = "txtAMP"
        Me.txtAMP.Size = New System.Drawing.Size(104, 20)
        Me.txtAMP.TabIndex = 4
        '
        'txtSonota
        '
        Me.txtSonota.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtSonota.Location = New System.Drawing.Point(132, 232)
        Me.txtSonota.Name = "txtSonota"
        Me.txtSonota.Size = New System.Drawing.Size(104, 20)
        Me.txtSonota.TabIndex = 14
        '
        'txtJinken
        '
        Me.txtJinken.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtJinken.Location = New System.Drawing.Point(132, 192)
        Me.txtJinken.Name = "txtJinken"
        Me.txtJinken.Size = New System.Drawing.Size(104, 20)
        Me.txtJinken.TabIndex = 12
        '
        'txtTool
        '
        Me.txtTool.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtTool.Location = New System.Drawing.Point(132, 152)
        Me.txtTool.Name = "txtTool"
        Me.txtTool.Size = New System.Drawing.Size(104, 20)
        Me.txtTool.TabIndex = 10
        '
        'txtKotu
        '
        Me.txtKotu.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtKotu.Location = New System.Drawing.Point(132, 112)
        Me.txtKotu.Name = "txtKotu"
        Me.txtKotu.Size = New System.Drawing.Size(104, 20)
        Me.txtKotu.TabIndex = 8
        '
        'txtKeitai
        '
        Me.txtKeitai.ImeMode = System.Windows.Forms.ImeMode.Disable
        Me.txtKeitai.Location = New System.Drawing.Point(132, 80)
        Me.txtKeitai.Name = "txtKeitai"
        Me.txtKeitai.Size = New System.Drawing.Size(104, 20)
        Me.txtKeitai.TabIndex = 6
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(41, 232)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(96, 24)
        Me.Label8.TabIndex = 15
        Me.Label8.Text = "その他"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(41, 192)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(96, 24)
        Me.Label9.TabIndex = 13
        Me.Label9.Text = "人件費"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(41, 152)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(96, 24)
        Me.Label6.TabIndex = 11
        Me.Label6.Text = "ツール費用"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(41, 112)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(96, 24)
        Me.Label7.TabIndex = 9
        Me.Label7.Text = "交通費"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(41, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(96, 24)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "携帯費用"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(41, 42)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(132, 24)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "ＡＭＰ料金"
        '
        'btnHyoji
        '
        Me.btnHyoji.BackColor = System.Drawing.Color.Gainsboro
        Me.btnHyoji.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnHyoji.Location = New System.Drawing.Point(352, 32)
        Me.btnHyoji.Name = "btnHyoji"
        Me.btnHyoji.Size = New System.Drawing.Size(120, 32)
        Me.btnHyoji.TabIndex = 1
        Me.btnHyoji.Text = "月次レポート表示"
        Me.btnHyoji.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(504, 32)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(120, 32)
        Me.btnCancel.TabIndex = 2
        Me.btnCancel.Text = "閉じる"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'CellReport1
        '
        Me.CellReport1.TemporaryPath = Nothing
        '
        'frmMonthlyReport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(648, 382)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnHyoji)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbMonth)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMonthlyReport"
        Me.Text = "月次レポート"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents CellReport1 As JalvoRia.VBReport.CellReport
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtKompo As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cmbMonth As System.Windows.Forms.ComboBox
    Friend WithEvents txtSouryou As System.Windows.Forms.TextBox
    Friend WithEvents txtSonota As System.Windows.Forms.TextBox
    Friend WithEvents txtJinken As System.Windows.Forms.TextBox
    Friend WithEvents txtTool As System.Windows.Forms.TextBox
    Friend WithEvents txtKotu As System.Windows.Forms.TextBox
    Friend WithEvents txtKeitai As System.Windows.Forms.TextBox
    Friend WithEvents txtAMP As System.Windows.Forms.TextBox
    Friend WithEvents btnHyoji As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
