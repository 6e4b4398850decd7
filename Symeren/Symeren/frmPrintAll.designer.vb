Imports JalvoRia

Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmPrintAll
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.ViewerControl1 = New JalvoRia.VBReport.ViewerControl()
        Me.SuspendLayout()
        '
        'ViewerControl1
        '
        Me.ViewerControl1.Enabled = False
        Me.ViewerControl1.Location = New System.Drawing.Point(73, 58)
        Me.ViewerControl1.MinimumSize = New System.Drawing.Size(64, 64)
        Me.ViewerControl1.Name = "ViewerControl1"
        Me.ViewerControl1.ShowAllButton = False
        Me.ViewerControl1.ShowAsideButton = False
        Me.ViewerControl1.ShowLastButton = False
        Me.ViewerControl1.ShowLengthwiseButton = False
        Me.ViewerControl1.ShowNextButton = False
        Me.ViewerControl1.ShowReportFrame = JalvoRia.VBReport.ReportFrame.None
        Me.ViewerControl1.ShowZoomButton = False
        Me.ViewerControl1.Size = New System.Drawing.Size(190, 126)
        Me.ViewerControl1.TabIndex = 0
        '
        'frmPrintAll
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 258)
        Me.Controls.Add(Me.ViewerControl1)
        Me.Name = "frmPrintAll"
        Me.Text = "Form1"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents ViewerControl1 As VBReport.ViewerControl
End Class
End Namespace
