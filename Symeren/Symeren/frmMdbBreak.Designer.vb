Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMdbBreak
    Inherits System.Windows.Forms.Form

    'Form は Dispose をオーバーライドしてコンポーネントのリストをクリーンアップします。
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMdbBreak))
        Me.btnAutoRestore = New System.Windows.Forms.Button()
        Me.btnSelfRestore = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblZendataOutput = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.btnManualRestore = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnAutoRestore
        '
        Me.btnAutoRestore.BackColor = System.Drawing.Color.Gainsboro
        Me.btnAutoRestore.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnAutoRestore.Location = New System.Drawing.Point(25, 123)
        Me.btnAutoRestore.Name = "btnAutoRestore"
        Me.btnAutoRestore.Size = New System.Drawing.Size(226, 40)
        Me.btnAutoRestore.TabIndex = 1
        Me.btnAutoRestore.Text = "自動リストア"
        Me.btnAutoRestore.UseVisualStyleBackColor = False
        '
        'btnSelfRestore
        '
        Me.btnSelfRestore.BackColor = System.Drawing.Color.Gainsboro
        Me.btnSelfRestore.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnSelfRestore.Location = New System.Drawing.Point(25, 66)
        Me.btnSelfRestore.Name = "btnSelfRestore"
        Me.btnSelfRestore.Size = New System.Drawing.Size(226, 40)
        Me.btnSelfRestore.TabIndex = 0
        Me.btnSelfRestore.Text = "操作マニュアル"
        Me.btnSelfRestore.UseVisualStyleBackColor = False
        '
        'btnClose
        '
        Me.btnClose.BackColor = System.Drawing.Color.Gainsboro
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnClose.Location = New System.Drawing.Point(25, 257)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(226, 40)
        Me.btnClose.TabIndex = 2
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(267, 139)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(299, 13)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "システムが自動的にバックアップフォルダからリストアします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(267, 81)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(146, 13)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "操作マニュアルを開きます。"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(267, 273)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(305, 13)
        Me.Label3.TabIndex = 5
        Me.Label3.Text = "この画面を閉じます。（次回起動時もこの画面が開きます）"
        '
        'lblZendataOutput
        '
        Me.lblZendataOutput.AutoSize = True
        Me.lblZendataOutput.Font = New System.Drawing.Font("MS UI Gothic", 9.75!)
        Me.lblZendataOutput.Location = New System.Drawing.Point(22, 317)
        Me.lblZendataOutput.Name = "lblZendataOutput"
        Me.lblZendataOutput.Size = New System.Drawing.Size(112, 13)
        Me.lblZendataOutput.TabIndex = 6
        Me.lblZendataOutput.Text = "作られませんでした。"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(22, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(432, 16)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "データベースが壊れています。動作を以下から選択してください。"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(267, 197)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(268, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "自分でバックアップファイルを指定してリストアします。" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        '
        'btnManualRestore
        '
        Me.btnManualRestore.BackColor = System.Drawing.Color.Gainsboro
        Me.btnManualRestore.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnManualRestore.Location = New System.Drawing.Point(25, 181)
        Me.btnManualRestore.Name = "btnManualRestore"
        Me.btnManualRestore.Size = New System.Drawing.Size(226, 40)
        Me.btnManualRestore.TabIndex = 8
        Me.btnManualRestore.Text = "手動リストア"
        Me.btnManualRestore.UseVisualStyleBackColor = False
        '
        'frmMdbBreak
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(617, 359)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.btnManualRestore)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.lblZendataOutput)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnSelfRestore)
        Me.Controls.Add(Me.btnAutoRestore)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMdbBreak"
        Me.Text = "データベース破損エラー"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnAutoRestore As System.Windows.Forms.Button
    Friend WithEvents btnSelfRestore As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblZendataOutput As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents btnManualRestore As System.Windows.Forms.Button
End Class
End Namespace
