Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFBAKakunin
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFBAKakunin))
        Me.btnJiko = New System.Windows.Forms.Button()
        Me.btnFba = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'btnJiko
        '
        Me.btnJiko.BackColor = System.Drawing.Color.Gainsboro
        Me.btnJiko.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnJiko.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnJiko.ForeColor = System.Drawing.Color.Black
        Me.btnJiko.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnJiko.Location = New System.Drawing.Point(169, 22)
        Me.btnJiko.Name = "btnJiko"
        Me.btnJiko.Size = New System.Drawing.Size(110, 41)
        Me.btnJiko.TabIndex = 5
        Me.btnJiko.Text = "自己発送"
        Me.btnJiko.UseVisualStyleBackColor = False
        '
        'btnFba
        '
        Me.btnFba.BackColor = System.Drawing.Color.Gainsboro
        Me.btnFba.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnFba.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold)
        Me.btnFba.ForeColor = System.Drawing.Color.Black
        Me.btnFba.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.btnFba.Location = New System.Drawing.Point(29, 22)
        Me.btnFba.Name = "btnFba"
        Me.btnFba.Size = New System.Drawing.Size(110, 41)
        Me.btnFba.TabIndex = 4
        Me.btnFba.Text = "FBA"
        Me.btnFba.UseVisualStyleBackColor = False
        '
        'frmFBAKakunin
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(311, 86)
        Me.Controls.Add(Me.btnJiko)
        Me.Controls.Add(Me.btnFba)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFBAKakunin"
        Me.Text = "FBA／自己発送　確認"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnJiko As Button
    Friend WithEvents btnFba As Button
End Class
End Namespace
