Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmListView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmListView))
        Me.DGViewList = New System.Windows.Forms.DataGridView()
        Me.detail = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.txtTitle = New System.Windows.Forms.TextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.txtColMax = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtColMin = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtChuMax = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.txtChuMin = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtTeiMax = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtTeiMin = New System.Windows.Forms.TextBox()
        Me.lblTei = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        CType(Me.DGViewList, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'DGViewList
        '
        Me.DGViewList.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DGViewList.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGViewList.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.detail})
        Me.DGViewList.Location = New System.Drawing.Point(3, 73)
        Me.DGViewList.Name = "DGViewList"
        Me.DGViewList.RowTemplate.Height = 21
        Me.DGViewList.Size = New System.Drawing.Size(937, 387)
        Me.DGViewList.TabIndex = 0
        '
        'detail
        '
        Me.detail.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.detail.HeaderText = "詳細ページ"
        Me.detail.Name = "detail"
        Me.detail.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.detail.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.detail.Text = "詳細ページ"
        Me.detail.UseColumnTextForButtonValue = True
        Me.detail.Width = 80
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTitle.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.lblTitle.Location = New System.Drawing.Point(204, 6)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(59, 16)
        Me.lblTitle.TabIndex = 1
        Me.lblTitle.Text = "タイトル"
        '
        'txtTitle
        '
        Me.txtTitle.BackColor = System.Drawing.Color.White
        Me.txtTitle.Location = New System.Drawing.Point(261, 5)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(249, 19)
        Me.txtTitle.TabIndex = 2
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Gray
        Me.Panel1.Controls.Add(Me.Button3)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Controls.Add(Me.txtColMax)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.txtColMin)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.txtChuMax)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.txtChuMin)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.txtTeiMax)
        Me.Panel1.Controls.Add(Me.Label3)
        Me.Panel1.Controls.Add(Me.txtTeiMin)
        Me.Panel1.Controls.Add(Me.lblTei)
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.txtTitle)
        Me.Panel1.Controls.Add(Me.lblTitle)
        Me.Panel1.Location = New System.Drawing.Point(3, 7)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(820, 60)
        Me.Panel1.TabIndex = 3
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(524, -6)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(77, 40)
        Me.Button3.TabIndex = 17
        Me.Button3.Text = "てすと"
        Me.Button3.UseVisualStyleBackColor = True
        Me.Button3.Visible = False
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(11, 12)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(77, 40)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "絞り込み"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'txtColMax
        '
        Me.txtColMax.BackColor = System.Drawing.Color.White
        Me.txtColMax.Location = New System.Drawing.Point(746, 34)
        Me.txtColMax.Name = "txtColMax"
        Me.txtColMax.Size = New System.Drawing.Size(51, 19)
        Me.txtColMax.TabIndex = 15
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Label5.Location = New System.Drawing.Point(715, 37)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(25, 16)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "～"
        '
        'txtColMin
        '
        Me.txtColMin.BackColor = System.Drawing.Color.White
        Me.txtColMin.Location = New System.Drawing.Point(658, 34)
        Me.txtColMin.Name = "txtColMin"
        Me.txtColMin.Size = New System.Drawing.Size(51, 19)
        Me.txtColMin.TabIndex = 13
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Label6.Location = New System.Drawing.Point(521, 37)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(122, 16)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "コレクター最安値"
        '
        'txtChuMax
        '
        Me.txtChuMax.BackColor = System.Drawing.Color.White
        Me.txtChuMax.Location = New System.Drawing.Point(393, 34)
        Me.txtChuMax.Name = "txtChuMax"
        Me.txtChuMax.Size = New System.Drawing.Size(51, 19)
        Me.txtChuMax.TabIndex = 11
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Label2.Location = New System.Drawing.Point(362, 37)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(25, 16)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "～"
        '
        'txtChuMin
        '
        Me.txtChuMin.BackColor = System.Drawing.Color.White
        Me.txtChuMin.Location = New System.Drawing.Point(305, 34)
        Me.txtChuMin.Name = "txtChuMin"
        Me.txtChuMin.Size = New System.Drawing.Size(51, 19)
        Me.txtChuMin.TabIndex = 9
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Label4.Location = New System.Drawing.Point(204, 35)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(93, 16)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "中古最安値"
        '
        'txtTeiMax
        '
        Me.txtTeiMax.BackColor = System.Drawing.Color.White
        Me.txtTeiMax.Location = New System.Drawing.Point(746, 6)
        Me.txtTeiMax.Name = "txtTeiMax"
        Me.txtTeiMax.Size = New System.Drawing.Size(51, 19)
        Me.txtTeiMax.TabIndex = 7
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.Label3.Location = New System.Drawing.Point(715, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(25, 16)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "～"
        '
        'txtTeiMin
        '
        Me.txtTeiMin.BackColor = System.Drawing.Color.White
        Me.txtTeiMin.Location = New System.Drawing.Point(658, 6)
        Me.txtTeiMin.Name = "txtTeiMin"
        Me.txtTeiMin.Size = New System.Drawing.Size(51, 19)
        Me.txtTeiMin.TabIndex = 5
        '
        'lblTei
        '
        Me.lblTei.AutoSize = True
        Me.lblTei.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.lblTei.ForeColor = System.Drawing.SystemColors.ButtonFace
        Me.lblTei.Location = New System.Drawing.Point(601, 7)
        Me.lblTei.Name = "lblTei"
        Me.lblTei.Size = New System.Drawing.Size(42, 16)
        Me.lblTei.TabIndex = 4
        Me.lblTei.Text = "定価"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Label1.Location = New System.Drawing.Point(99, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 19)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "検索条件："
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(829, 19)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(102, 39)
        Me.Button2.TabIndex = 17
        Me.Button2.Text = "終了"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'frmListView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(939, 462)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.DGViewList)
        Me.Controls.Add(Me.Panel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmListView"
        Me.Text = "リスト表示"
        CType(Me.DGViewList, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DGViewList As DataGridView
    Friend WithEvents lblTitle As Label
    Friend WithEvents txtTitle As TextBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents txtColMax As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents txtColMin As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents txtChuMax As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents txtChuMin As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents txtTeiMax As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents txtTeiMin As TextBox
    Friend WithEvents lblTei As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents detail As DataGridViewButtonColumn
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
End Class
End Namespace
