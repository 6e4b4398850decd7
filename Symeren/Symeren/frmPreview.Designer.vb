Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPreview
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPreview))
        Me.ViewerControl1 = New JalvoRia.VBReport.ViewerControl()
        Me.SuspendLayout()
        '
        'ViewerControl1
        '
        Me.ViewerControl1.Enabled = False
        Me.ViewerControl1.Location = New System.Drawing.Point(60, 29)
        Me.ViewerControl1.MinimumSize = New System.Drawing.Size(64, 64)
        Me.ViewerControl1.Name = "ViewerControl1"
        Me.ViewerControl1.ShowReportFrame = CType(0, JalvoRia.VBReport.ReportFrame)
        Me.ViewerControl1.ShowUseExcelPrint = True
        Me.ViewerControl1.Size = New System.Drawing.Size(813, 545)
        Me.ViewerControl1.TabIndex = 0
        '
        'frmPreview
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(936, 586)
        Me.Controls.Add(Me.ViewerControl1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmPreview"
        Me.Text = "frmPreview"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ViewerControl1 As JalvoRia.VBReport.ViewerControl
End Class
End Namespace
