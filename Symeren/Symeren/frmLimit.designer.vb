Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmLimit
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmLimit))
        Me.txtLimitTitle = New System.Windows.Forms.TextBox()
        Me.lblLimitTitle = New System.Windows.Forms.Label()
        Me.lblLimitTitleSub = New System.Windows.Forms.Label()
        Me.lblLimitSku = New System.Windows.Forms.Label()
        Me.txtLimitSku = New System.Windows.Forms.TextBox()
        Me.lblLimitCommentSub = New System.Windows.Forms.Label()
        Me.lblLimitComment = New System.Windows.Forms.Label()
        Me.txtLimitComment = New System.Windows.Forms.TextBox()
        Me.lblLimitSkuSub = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cmbMonth = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbFba = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.cmbMonthUnder = New System.Windows.Forms.ComboBox()
        Me.SuspendLayout()
        '
        'txtLimitTitle
        '
        Me.txtLimitTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimitTitle.Location = New System.Drawing.Point(12, 76)
        Me.txtLimitTitle.Name = "txtLimitTitle"
        Me.txtLimitTitle.Size = New System.Drawing.Size(153, 22)
        Me.txtLimitTitle.TabIndex = 1
        '
        'lblLimitTitle
        '
        Me.lblLimitTitle.AutoSize = True
        Me.lblLimitTitle.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimitTitle.Location = New System.Drawing.Point(9, 57)
        Me.lblLimitTitle.Name = "lblLimitTitle"
        Me.lblLimitTitle.Size = New System.Drawing.Size(59, 16)
        Me.lblLimitTitle.TabIndex = 12
        Me.lblLimitTitle.Text = "タイトル"
        '
        'lblLimitTitleSub
        '
        Me.lblLimitTitleSub.AutoSize = True
        Me.lblLimitTitleSub.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimitTitleSub.Location = New System.Drawing.Point(174, 79)
        Me.lblLimitTitleSub.Name = "lblLimitTitleSub"
        Me.lblLimitTitleSub.Size = New System.Drawing.Size(45, 15)
        Me.lblLimitTitleSub.TabIndex = 13
        Me.lblLimitTitleSub.Text = "を含む"
        '
        'lblLimitSku
        '
        Me.lblLimitSku.AutoSize = True
        Me.lblLimitSku.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimitSku.Location = New System.Drawing.Point(9, 9)
        Me.lblLimitSku.Name = "lblLimitSku"
        Me.lblLimitSku.Size = New System.Drawing.Size(41, 16)
        Me.lblLimitSku.TabIndex = 10
        Me.lblLimitSku.Text = "SKU"
        '
        'txtLimitSku
        '
        Me.txtLimitSku.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimitSku.Location = New System.Drawing.Point(12, 28)
        Me.txtLimitSku.Name = "txtLimitSku"
        Me.txtLimitSku.Size = New System.Drawing.Size(153, 22)
        Me.txtLimitSku.TabIndex = 0
        '
        'lblLimitCommentSub
        '
        Me.lblLimitCommentSub.AutoSize = True
        Me.lblLimitCommentSub.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimitCommentSub.Location = New System.Drawing.Point(174, 129)
        Me.lblLimitCommentSub.Name = "lblLimitCommentSub"
        Me.lblLimitCommentSub.Size = New System.Drawing.Size(45, 15)
        Me.lblLimitCommentSub.TabIndex = 15
        Me.lblLimitCommentSub.Text = "を含む"
        '
        'lblLimitComment
        '
        Me.lblLimitComment.AutoSize = True
        Me.lblLimitComment.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimitComment.Location = New System.Drawing.Point(9, 107)
        Me.lblLimitComment.Name = "lblLimitComment"
        Me.lblLimitComment.Size = New System.Drawing.Size(57, 16)
        Me.lblLimitComment.TabIndex = 14
        Me.lblLimitComment.Text = "コメント"
        '
        'txtLimitComment
        '
        Me.txtLimitComment.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtLimitComment.Location = New System.Drawing.Point(12, 126)
        Me.txtLimitComment.Name = "txtLimitComment"
        Me.txtLimitComment.Size = New System.Drawing.Size(153, 22)
        Me.txtLimitComment.TabIndex = 2
        '
        'lblLimitSkuSub
        '
        Me.lblLimitSkuSub.AutoSize = True
        Me.lblLimitSkuSub.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblLimitSkuSub.Location = New System.Drawing.Point(174, 31)
        Me.lblLimitSkuSub.Name = "lblLimitSkuSub"
        Me.lblLimitSkuSub.Size = New System.Drawing.Size(45, 15)
        Me.lblLimitSkuSub.TabIndex = 11
        Me.lblLimitSkuSub.Text = "を含む"
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnOK.Location = New System.Drawing.Point(145, 306)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(92, 30)
        Me.btnOK.TabIndex = 7
        Me.btnOK.Text = "絞り込み"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.Location = New System.Drawing.Point(8, 306)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(92, 30)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cmbMonth
        '
        Me.cmbMonth.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbMonth.FormattingEnabled = True
        Me.cmbMonth.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.cmbMonth.Location = New System.Drawing.Point(13, 178)
        Me.cmbMonth.Name = "cmbMonth"
        Me.cmbMonth.Size = New System.Drawing.Size(121, 23)
        Me.cmbMonth.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 159)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(167, 16)
        Me.Label1.TabIndex = 17
        Me.Label1.Text = "出品時からの経過期間"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(153, 182)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(51, 16)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "ヶ月超"
        '
        'cmbFba
        '
        Me.cmbFba.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbFba.FormattingEnabled = True
        Me.cmbFba.Items.AddRange(New Object() {"自己発送", "FBA"})
        Me.cmbFba.Location = New System.Drawing.Point(13, 271)
        Me.cmbFba.Name = "cmbFba"
        Me.cmbFba.Size = New System.Drawing.Size(121, 23)
        Me.cmbFba.TabIndex = 5
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(12, 251)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(107, 16)
        Me.Label3.TabIndex = 20
        Me.Label3.Text = "フルフィルメント"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(143, 274)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(32, 15)
        Me.Label4.TabIndex = 21
        Me.Label4.Text = "のみ"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(155, 216)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(67, 16)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = "ヶ月未満"
        '
        'cmbMonthUnder
        '
        Me.cmbMonthUnder.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbMonthUnder.FormattingEnabled = True
        Me.cmbMonthUnder.Items.AddRange(New Object() {"1", "2", "3", "4", "5", "6", "7", "8", "9", "10", "11", "12"})
        Me.cmbMonthUnder.Location = New System.Drawing.Point(15, 212)
        Me.cmbMonthUnder.Name = "cmbMonthUnder"
        Me.cmbMonthUnder.Size = New System.Drawing.Size(121, 23)
        Me.cmbMonthUnder.TabIndex = 4
        '
        'frmLimit
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(252, 354)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.cmbMonthUnder)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.cmbFba)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.cmbMonth)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lblLimitSkuSub)
        Me.Controls.Add(Me.lblLimitCommentSub)
        Me.Controls.Add(Me.lblLimitComment)
        Me.Controls.Add(Me.txtLimitComment)
        Me.Controls.Add(Me.lblLimitSku)
        Me.Controls.Add(Me.txtLimitSku)
        Me.Controls.Add(Me.lblLimitTitleSub)
        Me.Controls.Add(Me.lblLimitTitle)
        Me.Controls.Add(Me.txtLimitTitle)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmLimit"
        Me.Text = "絞り込み"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents txtLimitTitle As System.Windows.Forms.TextBox
    Friend WithEvents lblLimitTitle As System.Windows.Forms.Label
    Friend WithEvents lblLimitTitleSub As System.Windows.Forms.Label
    Friend WithEvents lblLimitSku As System.Windows.Forms.Label
    Friend WithEvents txtLimitSku As System.Windows.Forms.TextBox
    Friend WithEvents lblLimitCommentSub As System.Windows.Forms.Label
    Friend WithEvents lblLimitComment As System.Windows.Forms.Label
    Friend WithEvents txtLimitComment As System.Windows.Forms.TextBox
    Friend WithEvents lblLimitSkuSub As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents cmbMonth As ComboBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents cmbFba As ComboBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents cmbMonthUnder As ComboBox
End Class
End Namespace
