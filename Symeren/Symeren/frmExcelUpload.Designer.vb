Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExcelUpload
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmExcelUpload))
        Me.btnSelFile = New System.Windows.Forms.Button()
        Me.txtAmazonFile = New System.Windows.Forms.TextBox()
        Me.txtProcCnt = New System.Windows.Forms.Label()
        Me.lblProcCnt = New System.Windows.Forms.Label()
        Me.lblMessage = New System.Windows.Forms.Label()
        Me.lblListTitle = New System.Windows.Forms.Label()
        Me.lstErrorList = New System.Windows.Forms.ListBox()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnExec = New System.Windows.Forms.Button()
        Me.btnTemplateOut = New System.Windows.Forms.Button()
        Me.btnErrmsgOutput = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.chkNoQuantityChangeOK = New System.Windows.Forms.CheckBox()
        Me.btnExecSymeren = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnSelFile
        '
        Me.btnSelFile.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSelFile.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSelFile.Location = New System.Drawing.Point(161, 15)
        Me.btnSelFile.Name = "btnSelFile"
        Me.btnSelFile.Size = New System.Drawing.Size(143, 34)
        Me.btnSelFile.TabIndex = 21
        Me.btnSelFile.Text = "参照"
        Me.btnSelFile.UseVisualStyleBackColor = False
        '
        'txtAmazonFile
        '
        Me.txtAmazonFile.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAmazonFile.Location = New System.Drawing.Point(12, 119)
        Me.txtAmazonFile.Name = "txtAmazonFile"
        Me.txtAmazonFile.Size = New System.Drawing.Size(553, 23)
        Me.txtAmazonFile.TabIndex = 20
        '
        'txtProcCnt
        '
        Me.txtProcCnt.BackColor = System.Drawing.Color.White
        Me.txtProcCnt.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.txtProcCnt.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtProcCnt.Location = New System.Drawing.Point(300, 314)
        Me.txtProcCnt.Name = "txtProcCnt"
        Me.txtProcCnt.Size = New System.Drawing.Size(265, 24)
        Me.txtProcCnt.TabIndex = 19
        Me.txtProcCnt.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblProcCnt
        '
        Me.lblProcCnt.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.lblProcCnt.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblProcCnt.Location = New System.Drawing.Point(217, 314)
        Me.lblProcCnt.Name = "lblProcCnt"
        Me.lblProcCnt.Size = New System.Drawing.Size(81, 24)
        Me.lblProcCnt.TabIndex = 18
        Me.lblProcCnt.Text = "処理件数"
        Me.lblProcCnt.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMessage
        '
        Me.lblMessage.AutoSize = True
        Me.lblMessage.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMessage.Location = New System.Drawing.Point(11, 318)
        Me.lblMessage.Name = "lblMessage"
        Me.lblMessage.Size = New System.Drawing.Size(0, 13)
        Me.lblMessage.TabIndex = 17
        '
        'lblListTitle
        '
        Me.lblListTitle.AutoSize = True
        Me.lblListTitle.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblListTitle.Location = New System.Drawing.Point(9, 147)
        Me.lblListTitle.Name = "lblListTitle"
        Me.lblListTitle.Size = New System.Drawing.Size(114, 13)
        Me.lblListTitle.TabIndex = 16
        Me.lblListTitle.Text = "読み込みエラーリスト"
        '
        'lstErrorList
        '
        Me.lstErrorList.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lstErrorList.FormattingEnabled = True
        Me.lstErrorList.HorizontalScrollbar = True
        Me.lstErrorList.Location = New System.Drawing.Point(12, 163)
        Me.lstErrorList.Name = "lstErrorList"
        Me.lstErrorList.Size = New System.Drawing.Size(553, 108)
        Me.lstErrorList.TabIndex = 15
        '
        'btnQuit
        '
        Me.btnQuit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.Location = New System.Drawing.Point(422, 343)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(143, 32)
        Me.btnQuit.TabIndex = 14
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'btnExec
        '
        Me.btnExec.BackColor = System.Drawing.Color.Gainsboro
        Me.btnExec.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExec.Location = New System.Drawing.Point(369, 15)
        Me.btnExec.Name = "btnExec"
        Me.btnExec.Size = New System.Drawing.Size(196, 32)
        Me.btnExec.TabIndex = 13
        Me.btnExec.Text = "Amazon・せど楽に反映"
        Me.btnExec.UseVisualStyleBackColor = False
        '
        'btnTemplateOut
        '
        Me.btnTemplateOut.BackColor = System.Drawing.Color.Gainsboro
        Me.btnTemplateOut.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnTemplateOut.Location = New System.Drawing.Point(12, 15)
        Me.btnTemplateOut.Name = "btnTemplateOut"
        Me.btnTemplateOut.Size = New System.Drawing.Size(143, 34)
        Me.btnTemplateOut.TabIndex = 12
        Me.btnTemplateOut.Text = "テンプレート出力"
        Me.btnTemplateOut.UseVisualStyleBackColor = False
        '
        'btnErrmsgOutput
        '
        Me.btnErrmsgOutput.BackColor = System.Drawing.Color.Gainsboro
        Me.btnErrmsgOutput.Enabled = False
        Me.btnErrmsgOutput.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnErrmsgOutput.Location = New System.Drawing.Point(422, 277)
        Me.btnErrmsgOutput.Name = "btnErrmsgOutput"
        Me.btnErrmsgOutput.Size = New System.Drawing.Size(143, 32)
        Me.btnErrmsgOutput.TabIndex = 22
        Me.btnErrmsgOutput.Text = "エラー内容出力"
        Me.btnErrmsgOutput.UseVisualStyleBackColor = False
        '
        'btnCancel
        '
        Me.btnCancel.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnCancel.Location = New System.Drawing.Point(12, 343)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(142, 32)
        Me.btnCancel.TabIndex = 23
        Me.btnCancel.Text = "キャンセル"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'chkNoQuantityChangeOK
        '
        Me.chkNoQuantityChangeOK.AutoSize = True
        Me.chkNoQuantityChangeOK.Location = New System.Drawing.Point(12, 288)
        Me.chkNoQuantityChangeOK.Name = "chkNoQuantityChangeOK"
        Me.chkNoQuantityChangeOK.Size = New System.Drawing.Size(211, 16)
        Me.chkNoQuantityChangeOK.TabIndex = 24
        Me.chkNoQuantityChangeOK.Text = "在庫0の修正データ取り込みを許可する"
        Me.chkNoQuantityChangeOK.UseVisualStyleBackColor = True
        '
        'btnExecSymeren
        '
        Me.btnExecSymeren.BackColor = System.Drawing.Color.Gainsboro
        Me.btnExecSymeren.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExecSymeren.Location = New System.Drawing.Point(422, 81)
        Me.btnExecSymeren.Name = "btnExecSymeren"
        Me.btnExecSymeren.Size = New System.Drawing.Size(143, 32)
        Me.btnExecSymeren.TabIndex = 25
        Me.btnExecSymeren.Text = "せど楽に反映"
        Me.btnExecSymeren.UseVisualStyleBackColor = False
        '
        'frmExcelUpload
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(577, 385)
        Me.Controls.Add(Me.btnExecSymeren)
        Me.Controls.Add(Me.chkNoQuantityChangeOK)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnErrmsgOutput)
        Me.Controls.Add(Me.btnSelFile)
        Me.Controls.Add(Me.txtAmazonFile)
        Me.Controls.Add(Me.txtProcCnt)
        Me.Controls.Add(Me.lblProcCnt)
        Me.Controls.Add(Me.lblMessage)
        Me.Controls.Add(Me.lblListTitle)
        Me.Controls.Add(Me.lstErrorList)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.btnExec)
        Me.Controls.Add(Me.btnTemplateOut)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmExcelUpload"
        Me.Text = "エクセルファイルからの更新"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnSelFile As Button
    Friend WithEvents txtAmazonFile As TextBox
    Friend WithEvents txtProcCnt As Label
    Friend WithEvents lblProcCnt As Label
    Friend WithEvents lblMessage As Label
    Friend WithEvents lblListTitle As Label
    Friend WithEvents lstErrorList As ListBox
    Friend WithEvents btnQuit As Button
    Friend WithEvents btnExec As Button
    Friend WithEvents btnTemplateOut As Button
    Friend WithEvents btnErrmsgOutput As Button
    Friend WithEvents btnCancel As Button
    Friend WithEvents chkNoQuantityChangeOK As CheckBox
    Friend WithEvents btnExecSymeren As Button
End Class
End Namespace
