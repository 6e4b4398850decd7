Namespace Symeren
Partial Class frmUpLadStatus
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

    Friend WithEvents clmBatchID As System.Windows.Forms.ColumnHeader
    Friend WithEvents clmStatus As System.Windows.Forms.ColumnHeader
    Friend WithEvents lsvBatch As System.Windows.Forms.ListView
    Friend WithEvents clmDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents clbTime As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents clbAllCount As System.Windows.Forms.ColumnHeader
    Friend WithEvents clbWarning As System.Windows.Forms.ColumnHeader
    Friend WithEvents clbError As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmUpLadStatus))
        Me.lsvBatch = New System.Windows.Forms.ListView()
        Me.clmBatchID = New System.Windows.Forms.ColumnHeader()
        Me.clmStatus = New System.Windows.Forms.ColumnHeader()
        Me.clmDate = New System.Windows.Forms.ColumnHeader()
        Me.clbTime = New System.Windows.Forms.ColumnHeader()
        Me.clbAllCount = New System.Windows.Forms.ColumnHeader()
        Me.clbWarning = New System.Windows.Forms.ColumnHeader()
        Me.clbError = New System.Windows.Forms.ColumnHeader()
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lsvBatch
        '
        Me.lsvBatch.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lsvBatch.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.clmBatchID, Me.clmStatus, Me.clmDate, Me.clbTime, Me.clbAllCount, Me.clbWarning, Me.clbError})
        Me.lsvBatch.FullRowSelect = True
        Me.lsvBatch.GridLines = True
        Me.lsvBatch.HideSelection = False
        Me.lsvBatch.Location = New System.Drawing.Point(8, 40)
        Me.lsvBatch.Name = "lsvBatch"
        Me.lsvBatch.Size = New System.Drawing.Size(498, 336)
        Me.lsvBatch.TabIndex = 0
        Me.lsvBatch.UseCompatibleStateImageBehavior = False
        Me.lsvBatch.View = System.Windows.Forms.View.Details
        '
        'clmBatchID
        '
        Me.clmBatchID.Text = "ＩＤ"
        '
        'clmStatus
        '
        Me.clmStatus.Text = "状態"
        Me.clmStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clmStatus.Width = 75
        '
        'clmDate
        '
        Me.clmDate.Text = "日付"
        Me.clmDate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clmDate.Width = 80
        '
        'clbTime
        '
        Me.clbTime.Text = "時間"
        Me.clbTime.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clbTime.Width = 80
        '
        'clbAllCount
        '
        Me.clbAllCount.Text = "処理件数"
        Me.clbAllCount.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.clbAllCount.Width = 76
        '
        'clbWarning
        '
        Me.clbWarning.Text = "警告数"
        Me.clbWarning.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'clbError
        '
        Me.clbError.Text = "エラー数"
        Me.clbError.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'btnQuit
        '
        Me.btnQuit.BackColor = System.Drawing.Color.Gainsboro
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.ForeColor = System.Drawing.Color.Black
        Me.btnQuit.Location = New System.Drawing.Point(384, 8)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(104, 24)
        Me.btnQuit.TabIndex = 32
        Me.btnQuit.Text = "閉じる"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.Gainsboro
        Me.btnRefresh.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRefresh.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRefresh.ForeColor = System.Drawing.Color.Black
        Me.btnRefresh.Location = New System.Drawing.Point(8, 8)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(104, 24)
        Me.btnRefresh.TabIndex = 32
        Me.btnRefresh.Text = "更　　新"
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'frmUpLadStatus
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(508, 381)
        Me.Controls.Add(Me.btnQuit)
        Me.Controls.Add(Me.lsvBatch)
        Me.Controls.Add(Me.btnRefresh)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmUpLadStatus"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "アップロード確認"
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
