Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmRestorePrice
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmRestorePrice))
        Me.btnAma = New System.Windows.Forms.Button()
        Me.lblAma = New System.Windows.Forms.Label()
        Me.lblAmaUpdata = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnMk2 = New System.Windows.Forms.Button()
        Me.lblMk2 = New System.Windows.Forms.Label()
        Me.lblMK2Updata = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.lblTime = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'btnAma
        '
        Me.btnAma.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnAma.Location = New System.Drawing.Point(130, 86)
        Me.btnAma.Name = "btnAma"
        Me.btnAma.Size = New System.Drawing.Size(75, 59)
        Me.btnAma.TabIndex = 0
        Me.btnAma.Text = "切り替え"
        Me.btnAma.UseVisualStyleBackColor = True
        '
        'lblAma
        '
        Me.lblAma.AutoSize = True
        Me.lblAma.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAma.Location = New System.Drawing.Point(59, 27)
        Me.lblAma.Name = "lblAma"
        Me.lblAma.Size = New System.Drawing.Size(95, 24)
        Me.lblAma.TabIndex = 2
        Me.lblAma.Text = "Amazon"
        '
        'lblAmaUpdata
        '
        Me.lblAmaUpdata.AutoSize = True
        Me.lblAmaUpdata.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblAmaUpdata.Location = New System.Drawing.Point(82, 101)
        Me.lblAmaUpdata.Name = "lblAmaUpdata"
        Me.lblAmaUpdata.Size = New System.Drawing.Size(48, 33)
        Me.lblAmaUpdata.TabIndex = 4
        Me.lblAmaUpdata.Text = "○"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(40, 171)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(185, 41)
        Me.Label3.TabIndex = 5
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnMk2
        '
        Me.btnMk2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnMk2.Location = New System.Drawing.Point(260, 112)
        Me.btnMk2.Name = "btnMk2"
        Me.btnMk2.Size = New System.Drawing.Size(75, 59)
        Me.btnMk2.TabIndex = 6
        Me.btnMk2.Text = "切り替え"
        Me.btnMk2.UseVisualStyleBackColor = True
        '
        'lblMk2
        '
        Me.lblMk2.AutoSize = True
        Me.lblMk2.Font = New System.Drawing.Font("MS UI Gothic", 18.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMk2.Location = New System.Drawing.Point(349, 176)
        Me.lblMk2.Name = "lblMk2"
        Me.lblMk2.Size = New System.Drawing.Size(136, 24)
        Me.lblMk2.TabIndex = 7
        Me.lblMk2.Text = "せど楽MK-II"
        '
        'lblMK2Updata
        '
        Me.lblMK2Updata.AutoSize = True
        Me.lblMK2Updata.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblMK2Updata.Location = New System.Drawing.Point(257, 174)
        Me.lblMK2Updata.Name = "lblMK2Updata"
        Me.lblMK2Updata.Size = New System.Drawing.Size(48, 33)
        Me.lblMK2Updata.TabIndex = 8
        Me.lblMK2Updata.Text = "○"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.Location = New System.Drawing.Point(43, 232)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(305, 33)
        Me.Button1.TabIndex = 9
        Me.Button1.Text = "価格を戻す"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'lblStatus
        '
        Me.lblStatus.BackColor = System.Drawing.SystemColors.Info
        Me.lblStatus.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblStatus.Location = New System.Drawing.Point(229, 13)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(260, 48)
        Me.lblStatus.TabIndex = 10
        Me.lblStatus.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnClose
        '
        Me.btnClose.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnClose.Location = New System.Drawing.Point(404, 278)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(80, 28)
        Me.btnClose.TabIndex = 11
        Me.btnClose.Text = "閉じる"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'lblTime
        '
        Me.lblTime.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTime.Location = New System.Drawing.Point(260, 67)
        Me.lblTime.Name = "lblTime"
        Me.lblTime.Size = New System.Drawing.Size(229, 23)
        Me.lblTime.TabIndex = 12
        Me.lblTime.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(301, 174)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(47, 33)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "→"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 24.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(82, 67)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(47, 33)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "↑"
        '
        'frmRestorePrice
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 309)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblTime)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.lblMK2Updata)
        Me.Controls.Add(Me.lblMk2)
        Me.Controls.Add(Me.btnMk2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.lblAmaUpdata)
        Me.Controls.Add(Me.lblAma)
        Me.Controls.Add(Me.btnAma)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmRestorePrice"
        Me.Text = "価格情報のみ戻す"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnAma As Button
    Friend WithEvents lblAma As Label
    Friend WithEvents lblAmaUpdata As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents btnMk2 As Button
    Friend WithEvents lblMk2 As Label
    Friend WithEvents lblMK2Updata As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents lblStatus As Label
    Friend WithEvents btnClose As Button
    Friend WithEvents lblTime As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
End Class
End Namespace
