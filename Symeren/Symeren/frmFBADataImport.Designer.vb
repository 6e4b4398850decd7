Namespace Symeren
Partial Class frmFBADataImport
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFBADataImport))
        Me.btnExec = New System.Windows.Forms.Button()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblInfo = New System.Windows.Forms.Label()
        Me.txtResult = New System.Windows.Forms.TextBox()
        Me.txtStatus = New System.Windows.Forms.TextBox()
        Me.btnCansel = New System.Windows.Forms.Button()
        Me.txtTime = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'btnExec
        '
        Me.btnExec.BackColor = System.Drawing.Color.Gainsboro
        Me.btnExec.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExec.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExec.Location = New System.Drawing.Point(16, 12)
        Me.btnExec.Name = "btnExec"
        Me.btnExec.Size = New System.Drawing.Size(159, 32)
        Me.btnExec.TabIndex = 3
        Me.btnExec.Text = "データ取り込み開始"
        Me.btnExec.UseVisualStyleBackColor = False
        '
        'btnQuit
        '
        Me.btnQuit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.Location = New System.Drawing.Point(493, 323)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(76, 32)
        Me.btnQuit.TabIndex = 4
        Me.btnQuit.Text = "終　　　了"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'lblMessage
        '
        Me.lblMessage.Location = New System.Drawing.Point(24, 64)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(224, 24)
        Me.lblMessage.TabIndex = 7
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(18, 72)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(0, 12)
        Me.lblInfo.TabIndex = 9
        '
        'txtResult
        '
        Me.txtResult.BackColor = System.Drawing.SystemColors.Control
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(16, 59)
        Me.txtResult.Multiline = True
        Me.txtResult.Name = "txtResult"
        Me.txtResult.ReadOnly = True
        Me.txtResult.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtResult.Size = New System.Drawing.Size(553, 258)
        Me.txtResult.TabIndex = 10
        '
        'txtStatus
        '
        Me.txtStatus.Location = New System.Drawing.Point(318, 12)
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.ReadOnly = True
        Me.txtStatus.Size = New System.Drawing.Size(251, 19)
        Me.txtStatus.TabIndex = 11
        '
        'btnCansel
        '
        Me.btnCansel.BackColor = System.Drawing.Color.Gainsboro
        Me.btnCansel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCansel.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCansel.Location = New System.Drawing.Point(181, 12)
        Me.btnCansel.Name = "btnCansel"
        Me.btnCansel.Size = New System.Drawing.Size(97, 32)
        Me.btnCansel.TabIndex = 12
        Me.btnCansel.Text = "キャンセル"
        Me.btnCansel.UseVisualStyleBackColor = False
        '
        'txtTime
        '
        Me.txtTime.BackColor = System.Drawing.SystemColors.Control
        Me.txtTime.Enabled = False
        Me.txtTime.Location = New System.Drawing.Point(318, 34)
        Me.txtTime.Name = "txtTime"
        Me.txtTime.Size = New System.Drawing.Size(251, 19)
        Me.txtTime.TabIndex = 13
        '
        'frmFBADataImport
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(581, 367)
        Me.Controls.Add(Me.txtTime)
        Me.Controls.Add(Me.btnCansel)
        Me.Controls.Add(Me.txtStatus)
        Me.Controls.Add(Me.txtResult)
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnExec)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFBADataImport"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "差分データ取り込み"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnExec As System.Windows.Forms.Button
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents lblMessage As System.Windows.Forms.Label
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents txtResult As System.Windows.Forms.TextBox
    Friend WithEvents txtStatus As System.Windows.Forms.TextBox
    Friend WithEvents btnCansel As System.Windows.Forms.Button
    Friend WithEvents txtTime As System.Windows.Forms.TextBox
End Class
End Namespace
