Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAmtsToSymeren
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmAmtsToSymeren))
        Me.btnQuit = New System.Windows.Forms.Button()
        Me.btnExec = New System.Windows.Forms.Button()
        Me.btnSelFile = New System.Windows.Forms.Button()
        Me.txtAMTSFile = New System.Windows.Forms.TextBox()
        Me.txtCount = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.txt6PlanFile = New System.Windows.Forms.TextBox()
        Me.txtCount6Plan = New System.Windows.Forms.TextBox()
        Me.btnSansyo6Plan = New System.Windows.Forms.Button()
        Me.btnExe6Plan = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.txtAmtsPremium = New System.Windows.Forms.TextBox()
        Me.txtCountAmtsPremium = New System.Windows.Forms.TextBox()
        Me.btnSansyoAmtsPremium = New System.Windows.Forms.Button()
        Me.btnExeAmtsPremium = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.txtGAGA = New System.Windows.Forms.TextBox()
        Me.txtCountGAGA = New System.Windows.Forms.TextBox()
        Me.btnSansyouGAGA = New System.Windows.Forms.Button()
        Me.btnExeGAGA = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.txtGanso = New System.Windows.Forms.TextBox()
        Me.txtCountGanso = New System.Windows.Forms.TextBox()
        Me.btnSanshoGanso = New System.Windows.Forms.Button()
        Me.btnExeGanso = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnQuit
        '
        Me.btnQuit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnQuit.BackColor = System.Drawing.SystemColors.Control
        Me.btnQuit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnQuit.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnQuit.Location = New System.Drawing.Point(420, 601)
        Me.btnQuit.Name = "btnQuit"
        Me.btnQuit.Size = New System.Drawing.Size(76, 32)
        Me.btnQuit.TabIndex = 11
        Me.btnQuit.Text = "終　　　了"
        Me.btnQuit.UseVisualStyleBackColor = False
        '
        'btnExec
        '
        Me.btnExec.BackColor = System.Drawing.SystemColors.Control
        Me.btnExec.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExec.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExec.Location = New System.Drawing.Point(6, 63)
        Me.btnExec.Name = "btnExec"
        Me.btnExec.Size = New System.Drawing.Size(153, 32)
        Me.btnExec.TabIndex = 10
        Me.btnExec.Text = "データベース変換開始"
        Me.btnExec.UseVisualStyleBackColor = False
        '
        'btnSelFile
        '
        Me.btnSelFile.BackColor = System.Drawing.SystemColors.Control
        Me.btnSelFile.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSelFile.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSelFile.ForeColor = System.Drawing.Color.Black
        Me.btnSelFile.Location = New System.Drawing.Point(366, 10)
        Me.btnSelFile.Name = "btnSelFile"
        Me.btnSelFile.Size = New System.Drawing.Size(96, 23)
        Me.btnSelFile.TabIndex = 9
        Me.btnSelFile.Text = "参照"
        Me.btnSelFile.UseVisualStyleBackColor = False
        '
        'txtAMTSFile
        '
        Me.txtAMTSFile.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAMTSFile.Location = New System.Drawing.Point(6, 35)
        Me.txtAMTSFile.Name = "txtAMTSFile"
        Me.txtAMTSFile.Size = New System.Drawing.Size(456, 23)
        Me.txtAMTSFile.TabIndex = 8
        '
        'txtCount
        '
        Me.txtCount.Location = New System.Drawing.Point(165, 71)
        Me.txtCount.Name = "txtCount"
        Me.txtCount.Size = New System.Drawing.Size(107, 19)
        Me.txtCount.TabIndex = 12
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtAMTSFile)
        Me.GroupBox1.Controls.Add(Me.txtCount)
        Me.GroupBox1.Controls.Add(Me.btnSelFile)
        Me.GroupBox1.Controls.Add(Me.btnExec)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(484, 105)
        Me.GroupBox1.TabIndex = 13
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "ＡＭＴＳ-PRO"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.txt6PlanFile)
        Me.GroupBox2.Controls.Add(Me.txtCount6Plan)
        Me.GroupBox2.Controls.Add(Me.btnSansyo6Plan)
        Me.GroupBox2.Controls.Add(Me.btnExe6Plan)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 123)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(484, 110)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "6Plan(APC-PRO)"
        '
        'txt6PlanFile
        '
        Me.txt6PlanFile.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txt6PlanFile.Location = New System.Drawing.Point(6, 37)
        Me.txt6PlanFile.Name = "txt6PlanFile"
        Me.txt6PlanFile.Size = New System.Drawing.Size(456, 23)
        Me.txt6PlanFile.TabIndex = 8
        '
        'txtCount6Plan
        '
        Me.txtCount6Plan.Location = New System.Drawing.Point(165, 73)
        Me.txtCount6Plan.Name = "txtCount6Plan"
        Me.txtCount6Plan.Size = New System.Drawing.Size(107, 19)
        Me.txtCount6Plan.TabIndex = 12
        '
        'btnSansyo6Plan
        '
        Me.btnSansyo6Plan.BackColor = System.Drawing.SystemColors.Control
        Me.btnSansyo6Plan.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSansyo6Plan.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSansyo6Plan.ForeColor = System.Drawing.Color.Black
        Me.btnSansyo6Plan.Location = New System.Drawing.Point(366, 11)
        Me.btnSansyo6Plan.Name = "btnSansyo6Plan"
        Me.btnSansyo6Plan.Size = New System.Drawing.Size(96, 23)
        Me.btnSansyo6Plan.TabIndex = 9
        Me.btnSansyo6Plan.Text = "参照"
        Me.btnSansyo6Plan.UseVisualStyleBackColor = False
        '
        'btnExe6Plan
        '
        Me.btnExe6Plan.BackColor = System.Drawing.SystemColors.Control
        Me.btnExe6Plan.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExe6Plan.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExe6Plan.Location = New System.Drawing.Point(6, 65)
        Me.btnExe6Plan.Name = "btnExe6Plan"
        Me.btnExe6Plan.Size = New System.Drawing.Size(153, 32)
        Me.btnExe6Plan.TabIndex = 10
        Me.btnExe6Plan.Text = "データベース変換開始"
        Me.btnExe6Plan.UseVisualStyleBackColor = False
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.txtAmtsPremium)
        Me.GroupBox3.Controls.Add(Me.txtCountAmtsPremium)
        Me.GroupBox3.Controls.Add(Me.btnSansyoAmtsPremium)
        Me.GroupBox3.Controls.Add(Me.btnExeAmtsPremium)
        Me.GroupBox3.Location = New System.Drawing.Point(12, 239)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(484, 108)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "AMTS-Premium"
        '
        'txtAmtsPremium
        '
        Me.txtAmtsPremium.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtAmtsPremium.Location = New System.Drawing.Point(6, 37)
        Me.txtAmtsPremium.Name = "txtAmtsPremium"
        Me.txtAmtsPremium.Size = New System.Drawing.Size(456, 23)
        Me.txtAmtsPremium.TabIndex = 8
        '
        'txtCountAmtsPremium
        '
        Me.txtCountAmtsPremium.Location = New System.Drawing.Point(165, 72)
        Me.txtCountAmtsPremium.Name = "txtCountAmtsPremium"
        Me.txtCountAmtsPremium.Size = New System.Drawing.Size(107, 19)
        Me.txtCountAmtsPremium.TabIndex = 12
        '
        'btnSansyoAmtsPremium
        '
        Me.btnSansyoAmtsPremium.BackColor = System.Drawing.SystemColors.Control
        Me.btnSansyoAmtsPremium.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSansyoAmtsPremium.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSansyoAmtsPremium.ForeColor = System.Drawing.Color.Black
        Me.btnSansyoAmtsPremium.Location = New System.Drawing.Point(366, 11)
        Me.btnSansyoAmtsPremium.Name = "btnSansyoAmtsPremium"
        Me.btnSansyoAmtsPremium.Size = New System.Drawing.Size(96, 23)
        Me.btnSansyoAmtsPremium.TabIndex = 9
        Me.btnSansyoAmtsPremium.Text = "参照"
        Me.btnSansyoAmtsPremium.UseVisualStyleBackColor = False
        '
        'btnExeAmtsPremium
        '
        Me.btnExeAmtsPremium.BackColor = System.Drawing.SystemColors.Control
        Me.btnExeAmtsPremium.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExeAmtsPremium.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExeAmtsPremium.Location = New System.Drawing.Point(6, 64)
        Me.btnExeAmtsPremium.Name = "btnExeAmtsPremium"
        Me.btnExeAmtsPremium.Size = New System.Drawing.Size(153, 32)
        Me.btnExeAmtsPremium.TabIndex = 10
        Me.btnExeAmtsPremium.Text = "データベース変換開始"
        Me.btnExeAmtsPremium.UseVisualStyleBackColor = False
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.txtGAGA)
        Me.GroupBox4.Controls.Add(Me.txtCountGAGA)
        Me.GroupBox4.Controls.Add(Me.btnSansyouGAGA)
        Me.GroupBox4.Controls.Add(Me.btnExeGAGA)
        Me.GroupBox4.Location = New System.Drawing.Point(12, 353)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(484, 104)
        Me.GroupBox4.TabIndex = 16
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "GAGA"
        '
        'txtGAGA
        '
        Me.txtGAGA.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGAGA.Location = New System.Drawing.Point(6, 37)
        Me.txtGAGA.Name = "txtGAGA"
        Me.txtGAGA.Size = New System.Drawing.Size(456, 23)
        Me.txtGAGA.TabIndex = 8
        '
        'txtCountGAGA
        '
        Me.txtCountGAGA.Location = New System.Drawing.Point(165, 71)
        Me.txtCountGAGA.Name = "txtCountGAGA"
        Me.txtCountGAGA.Size = New System.Drawing.Size(107, 19)
        Me.txtCountGAGA.TabIndex = 12
        '
        'btnSansyouGAGA
        '
        Me.btnSansyouGAGA.BackColor = System.Drawing.SystemColors.Control
        Me.btnSansyouGAGA.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSansyouGAGA.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSansyouGAGA.ForeColor = System.Drawing.Color.Black
        Me.btnSansyouGAGA.Location = New System.Drawing.Point(366, 12)
        Me.btnSansyouGAGA.Name = "btnSansyouGAGA"
        Me.btnSansyouGAGA.Size = New System.Drawing.Size(96, 23)
        Me.btnSansyouGAGA.TabIndex = 9
        Me.btnSansyouGAGA.Text = "参照"
        Me.btnSansyouGAGA.UseVisualStyleBackColor = False
        '
        'btnExeGAGA
        '
        Me.btnExeGAGA.BackColor = System.Drawing.SystemColors.Control
        Me.btnExeGAGA.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExeGAGA.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExeGAGA.Location = New System.Drawing.Point(6, 63)
        Me.btnExeGAGA.Name = "btnExeGAGA"
        Me.btnExeGAGA.Size = New System.Drawing.Size(153, 32)
        Me.btnExeGAGA.TabIndex = 10
        Me.btnExeGAGA.Text = "データベース変換開始"
        Me.btnExeGAGA.UseVisualStyleBackColor = False
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.txtGanso)
        Me.GroupBox5.Controls.Add(Me.txtCountGanso)
        Me.GroupBox5.Controls.Add(Me.btnSanshoGanso)
        Me.GroupBox5.Controls.Add(Me.btnExeGanso)
        Me.GroupBox5.Location = New System.Drawing.Point(12, 463)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(484, 104)
        Me.GroupBox5.TabIndex = 17
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "元祖改定王"
        '
        'txtGanso
        '
        Me.txtGanso.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtGanso.Location = New System.Drawing.Point(6, 37)
        Me.txtGanso.Name = "txtGanso"
        Me.txtGanso.Size = New System.Drawing.Size(456, 23)
        Me.txtGanso.TabIndex = 8
        '
        'txtCountGanso
        '
        Me.txtCountGanso.Location = New System.Drawing.Point(165, 71)
        Me.txtCountGanso.Name = "txtCountGanso"
        Me.txtCountGanso.Size = New System.Drawing.Size(107, 19)
        Me.txtCountGanso.TabIndex = 12
        '
        'btnSanshoGanso
        '
        Me.btnSanshoGanso.BackColor = System.Drawing.SystemColors.Control
        Me.btnSanshoGanso.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSanshoGanso.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnSanshoGanso.ForeColor = System.Drawing.Color.Black
        Me.btnSanshoGanso.Location = New System.Drawing.Point(366, 12)
        Me.btnSanshoGanso.Name = "btnSanshoGanso"
        Me.btnSanshoGanso.Size = New System.Drawing.Size(96, 23)
        Me.btnSanshoGanso.TabIndex = 9
        Me.btnSanshoGanso.Text = "参照"
        Me.btnSanshoGanso.UseVisualStyleBackColor = False
        '
        'btnExeGanso
        '
        Me.btnExeGanso.BackColor = System.Drawing.SystemColors.Control
        Me.btnExeGanso.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnExeGanso.Font = New System.Drawing.Font("MS UI Gothic", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnExeGanso.Location = New System.Drawing.Point(6, 63)
        Me.btnExeGanso.Name = "btnExeGanso"
        Me.btnExeGanso.Size = New System.Drawing.Size(153, 32)
        Me.btnExeGanso.TabIndex = 10
        Me.btnExeGanso.Text = "データベース変換開始"
        Me.btnExeGanso.UseVisualStyleBackColor = False
        '
        'frmAmtsToSymeren
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(508, 644)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.btnQuit)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmAmtsToSymeren"
        Me.Text = "他社データベース変換"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnQuit As System.Windows.Forms.Button
    Friend WithEvents btnExec As System.Windows.Forms.Button
    Friend WithEvents btnSelFile As System.Windows.Forms.Button
    Friend WithEvents txtAMTSFile As System.Windows.Forms.TextBox
    Friend WithEvents txtCount As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txt6PlanFile As System.Windows.Forms.TextBox
    Friend WithEvents txtCount6Plan As System.Windows.Forms.TextBox
    Friend WithEvents btnSansyo6Plan As System.Windows.Forms.Button
    Friend WithEvents btnExe6Plan As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents txtAmtsPremium As System.Windows.Forms.TextBox
    Friend WithEvents txtCountAmtsPremium As System.Windows.Forms.TextBox
    Friend WithEvents btnSansyoAmtsPremium As System.Windows.Forms.Button
    Friend WithEvents btnExeAmtsPremium As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents txtGAGA As System.Windows.Forms.TextBox
    Friend WithEvents txtCountGAGA As System.Windows.Forms.TextBox
    Friend WithEvents btnSansyouGAGA As System.Windows.Forms.Button
    Friend WithEvents btnExeGAGA As System.Windows.Forms.Button
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents txtGanso As System.Windows.Forms.TextBox
    Friend WithEvents txtCountGanso As System.Windows.Forms.TextBox
    Friend WithEvents btnSanshoGanso As System.Windows.Forms.Button
    Friend WithEvents btnExeGanso As System.Windows.Forms.Button
End Class
End Namespace
