Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmJutyuFBA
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmJutyuFBA))
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.lstOrder = New System.Windows.Forms.ListBox()
        Me.txtMailBody = New System.Windows.Forms.RichTextBox()
        Me.btnJutyu = New System.Windows.Forms.Button()
        Me.btnZenjutyu = New System.Windows.Forms.Button()
        Me.btnSakujo = New System.Windows.Forms.Button()
        Me.btnIkkatuSakujo = New System.Windows.Forms.Button()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.numTimeout = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnMsgAutoSend = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtMsg = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.btnMsgRestore = New System.Windows.Forms.Button()
        Me.btnMsgSave = New System.Windows.Forms.Button()
        Me.btnMsgSend = New System.Windows.Forms.Button()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnDispPreview = New System.Windows.Forms.Button()
        Me.lblNotYetSendMail = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.LabelInfo = New System.Windows.Forms.Label()
        CType(Me.numTimeout, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnQuit
        '
        Me.btnQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.ForeColor = System.Drawing.Color.Black
        Me.btnQuit.Location = New System.Drawing.Point(931, 632)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(128, 24)
        Me.btnQuit.TabIndex = 36
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'lstOrder
        '
        Me.lstOrder.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lstOrder.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstOrder.HorizontalScrollbar = True
        Me.lstOrder.ItemHeight = 15
        Me.lstOrder.Location = New System.Drawing.Point(12, 48)
        Me.lstOrder.Name = "lstOrder"
        Me.lstOrder.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstOrder.Size = New System.Drawing.Size(650, 259)
        Me.lstOrder.TabIndex = 37
        '
        'txtMailBody
        '
        Me.txtMailBody.AutoWordSelection = True
        Me.txtMailBody.BackColor = System.Drawing.Color.White
        Me.txtMailBody.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMailBody.Location = New System.Drawing.Point(12, 322)
        Me.txtMailBody.Name = "txtMailBody"
        Me.txtMailBody.ReadOnly = True
        Me.txtMailBody.Size = New System.Drawing.Size(650, 304)
        Me.txtMailBody.TabIndex = 38
        Me.txtMailBody.Text = ""
        '
        'btnJutyu
        '
        Me.btnJutyu.BackColor = System.Drawing.Color.Gainsboro
        Me.btnJutyu.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnJutyu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnJutyu.ForeColor = System.Drawing.Color.Black
        Me.btnJutyu.Location = New System.Drawing.Point(12, 12)
        Me.btnJutyu.Name = "btnJutyu"
        Me.btnJutyu.Size = New System.Drawing.Size(80, 30)
        Me.btnJutyu.TabIndex = 39
        Me.btnJutyu.Text = "受注"
        Me.btnJutyu.UseVisualStyleBackColor = False
        '
        'btnZenjutyu
        '
        Me.btnZenjutyu.BackColor = System.Drawing.Color.Gainsboro
        Me.btnZenjutyu.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnZenjutyu.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnZenjutyu.ForeColor = System.Drawing.Color.Black
        Me.btnZenjutyu.Location = New System.Drawing.Point(107, 16)
        Me.btnZenjutyu.Name = "btnZenjutyu"
        Me.btnZenjutyu.Size = New System.Drawing.Size(108, 24)
        Me.btnZenjutyu.TabIndex = 40
        Me.btnZenjutyu.Text = "全注文取得"
        Me.btnZenjutyu.UseVisualStyleBackColor = False
        '
        'btnSakujo
        '
        Me.btnSakujo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSakujo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSakujo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSakujo.ForeColor = System.Drawing.Color.Black
        Me.btnSakujo.Location = New System.Drawing.Point(471, 20)
        Me.btnSakujo.Name = "btnSakujo"
        Me.btnSakujo.Size = New System.Drawing.Size(80, 24)
        Me.btnSakujo.TabIndex = 41
        Me.btnSakujo.Text = "削除"
        Me.btnSakujo.UseVisualStyleBackColor = False
        '
        'btnIkkatuSakujo
        '
        Me.btnIkkatuSakujo.BackColor = System.Drawing.Color.Gainsboro
        Me.btnIkkatuSakujo.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnIkkatuSakujo.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnIkkatuSakujo.ForeColor = System.Drawing.Color.Black
        Me.btnIkkatuSakujo.Location = New System.Drawing.Point(582, 20)
        Me.btnIkkatuSakujo.Name = "btnIkkatuSakujo"
        Me.btnIkkatuSakujo.Size = New System.Drawing.Size(80, 24)
        Me.btnIkkatuSakujo.TabIndex = 42
        Me.btnIkkatuSakujo.Text = "一括削除"
        Me.btnIkkatuSakujo.UseVisualStyleBackColor = False
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(385, 5)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(53, 12)
        Me.lblInfo.TabIndex = 43
        Me.lblInfo.Text = "状況説明"
        '
        'btnCancel
        '
        Me.btnCancel.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCancel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCancel.ForeColor = System.Drawing.Color.Black
        Me.btnCancel.Location = New System.Drawing.Point(240, 12)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(91, 30)
        Me.btnCancel.TabIndex = 44
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = False
        '
        'numTimeout
        '
        Me.numTimeout.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.numTimeout.Location = New System.Drawing.Point(151, 640)
        Me.numTimeout.Maximum = New Decimal(New Integer() {720, 0, 0, 0})
        Me.numTimeout.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numTimeout.Name = "numTimeout"
        Me.numTimeout.Size = New System.Drawing.Size(52, 22)
        Me.numTimeout.TabIndex = 45
        Me.numTimeout.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(12, 642)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(133, 15)
        Me.Label1.TabIndex = 46
        Me.Label1.Text = "受注処理タイムアウト"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(207, 644)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(22, 15)
        Me.Label2.TabIndex = 47
        Me.Label2.Text = "分"
        '
        'btnMsgAutoSend
        '
        Me.btnMsgAutoSend.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMsgAutoSend.Location = New System.Drawing.Point(407, 635)
        Me.btnMsgAutoSend.Name = "btnMsgAutoSend"
        Me.btnMsgAutoSend.Size = New System.Drawing.Size(83, 23)
        Me.btnMsgAutoSend.TabIndex = 48
        Me.btnMsgAutoSend.Text = "送信設定"
        Me.btnMsgAutoSend.UseVisualStyleBackColor = True
        Me.btnMsgAutoSend.Visible = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(693, -1)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(23, 12)
        Me.Label3.TabIndex = 49
        Me.Label3.Text = "620"
        Me.Label3.Visible = False
        '
        'txtMsg
        '
        Me.txtMsg.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtMsg.Location = New System.Drawing.Point(695, 116)
        Me.txtMsg.Multiline = True
        Me.txtMsg.Name = "txtMsg"
        Me.txtMsg.Size = New System.Drawing.Size(366, 387)
        Me.txtMsg.TabIndex = 50
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(695, 30)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(115, 15)
        Me.Label4.TabIndex = 51
        Me.Label4.Text = "送信メールタイトル"
        '
        'btnMsgRestore
        '
        Me.btnMsgRestore.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMsgRestore.Location = New System.Drawing.Point(950, 507)
        Me.btnMsgRestore.Name = "btnMsgRestore"
        Me.btnMsgRestore.Size = New System.Drawing.Size(109, 25)
        Me.btnMsgRestore.TabIndex = 52
        Me.btnMsgRestore.Text = "初期値に戻す"
        Me.btnMsgRestore.UseVisualStyleBackColor = True
        '
        'btnMsgSave
        '
        Me.btnMsgSave.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMsgSave.Location = New System.Drawing.Point(697, 507)
        Me.btnMsgSave.Name = "btnMsgSave"
        Me.btnMsgSave.Size = New System.Drawing.Size(116, 25)
        Me.btnMsgSave.TabIndex = 53
        Me.btnMsgSave.Text = "タイトル・本文保存"
        Me.btnMsgSave.UseVisualStyleBackColor = True
        '
        'btnMsgSend
        '
        Me.btnMsgSend.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMsgSend.Location = New System.Drawing.Point(235, 635)
        Me.btnMsgSend.Name = "btnMsgSend"
        Me.btnMsgSend.Size = New System.Drawing.Size(85, 23)
        Me.btnMsgSend.TabIndex = 54
        Me.btnMsgSend.Text = "メール送信"
        Me.btnMsgSend.UseVisualStyleBackColor = True
        Me.btnMsgSend.Visible = False
        '
        'txtTitle
        '
        Me.txtTitle.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtTitle.Location = New System.Drawing.Point(695, 48)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(366, 22)
        Me.txtTitle.TabIndex = 55
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(695, 101)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(101, 15)
        Me.Label5.TabIndex = 56
        Me.Label5.Text = "送信メール本文"
        '
        'btnDispPreview
        '
        Me.btnDispPreview.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnDispPreview.Location = New System.Drawing.Point(834, 507)
        Me.btnDispPreview.Name = "btnDispPreview"
        Me.btnDispPreview.Size = New System.Drawing.Size(75, 25)
        Me.btnDispPreview.TabIndex = 57
        Me.btnDispPreview.Text = "プレビュー"
        Me.btnDispPreview.UseVisualStyleBackColor = True
        '
        'lblNotYetSendMail
        '
        Me.lblNotYetSendMail.AutoSize = True
        Me.lblNotYetSendMail.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblNotYetSendMail.Location = New System.Drawing.Point(326, 637)
        Me.lblNotYetSendMail.Name = "lblNotYetSendMail"
        Me.lblNotYetSendMail.Size = New System.Drawing.Size(75, 15)
        Me.lblNotYetSendMail.TabIndex = 58
        Me.lblNotYetSendMail.Text = "未送信0件"
        Me.lblNotYetSendMail.Visible = False
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'LabelInfo
        '
        Me.LabelInfo.AutoSize = True
        Me.LabelInfo.Location = New System.Drawing.Point(343, 28)
        Me.LabelInfo.Name = "LabelInfo"
        Me.LabelInfo.Size = New System.Drawing.Size(0, 12)
        Me.LabelInfo.TabIndex = 59
        '
        'frmJutyuFBA
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(1069, 663)
        Me.Controls.Add(Me.LabelInfo)
        Me.Controls.Add(Me.lblNotYetSendMail)
        Me.Controls.Add(Me.btnDispPreview)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtTitle)
        Me.Controls.Add(Me.btnMsgSend)
        Me.Controls.Add(Me.btnMsgSave)
        Me.Controls.Add(Me.btnMsgRestore)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.txtMsg)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnMsgAutoSend)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.numTimeout)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.btnIkkatuSakujo)
        Me.Controls.Add(Me.btnSakujo)
        Me.Controls.Add(Me.btnZenjutyu)
        Me.Controls.Add(Me.btnJutyu)
        Me.Controls.Add(Me.txtMailBody)
        Me.Controls.Add(Me.lstOrder)
        Me.Controls.Add(Me.btnQuit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmJutyuFBA"
        Me.Text = "注文管理（ＦＢＡ）"
        CType(Me.numTimeout, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents lstOrder As System.Windows.Forms.ListBox
    Friend WithEvents txtMailBody As System.Windows.Forms.RichTextBox
    Friend WithEvents btnJutyu As System.Windows.Forms.Button
    Friend WithEvents btnZenjutyu As System.Windows.Forms.Button
    Friend WithEvents btnSakujo As System.Windows.Forms.Button
    Friend WithEvents btnIkkatuSakujo As System.Windows.Forms.Button
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents numTimeout As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnMsgAutoSend As Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents txtMsg As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnMsgRestore As Button
    Friend WithEvents btnMsgSave As Button
    Friend WithEvents btnMsgSend As Button
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnDispPreview As System.Windows.Forms.Button
    Friend WithEvents lblNotYetSendMail As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents LabelInfo As System.Windows.Forms.Label
End Class
End Namespace
