Namespace Symeren
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSMTPAuth
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents ChkSMTPAuth As System.Windows.Forms.CheckBox
    Friend WithEvents RdoPOP As System.Windows.Forms.RadioButton
    Friend WithEvents RdoNext As System.Windows.Forms.RadioButton
    Friend WithEvents TxtAccount As System.Windows.Forms.TextBox
    Friend WithEvents BtnOK As System.Windows.Forms.Button
    Friend WithEvents BtnCancel As System.Windows.Forms.Button
    Friend WithEvents txtPassword As System.Windows.Forms.MaskedTextBox
    Friend WithEvents chkPopBefore As System.Windows.Forms.CheckBox

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSMTPAuth))
        Me.ChkSMTPAuth = New System.Windows.Forms.CheckBox()
        Me.RdoPOP = New System.Windows.Forms.RadioButton()
        Me.RdoNext = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TxtAccount = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.BtnOK = New System.Windows.Forms.Button()
        Me.BtnCancel = New System.Windows.Forms.Button()
        Me.chkPopBefore = New System.Windows.Forms.CheckBox()
        Me.txtPassword = New System.Windows.Forms.MaskedTextBox()
        Me.SuspendLayout()
        '
        'ChkSMTPAuth
        '
        Me.ChkSMTPAuth.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ChkSMTPAuth.Location = New System.Drawing.Point(16, 40)
        Me.ChkSMTPAuth.Name = "ChkSMTPAuth"
        Me.ChkSMTPAuth.Size = New System.Drawing.Size(151, 24)
        Me.ChkSMTPAuth.TabIndex = 0
        Me.ChkSMTPAuth.Text = "SMTP認証が必要"
        '
        'RdoPOP
        '
        Me.RdoPOP.Enabled = False
        Me.RdoPOP.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RdoPOP.Location = New System.Drawing.Point(48, 72)
        Me.RdoPOP.Name = "RdoPOP"
        Me.RdoPOP.Size = New System.Drawing.Size(288, 32)
        Me.RdoPOP.TabIndex = 1
        Me.RdoPOP.Text = "受信メールサーバーと同じ設定を使用する"
        '
        'RdoNext
        '
        Me.RdoNext.Enabled = False
        Me.RdoNext.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.RdoNext.Location = New System.Drawing.Point(48, 112)
        Me.RdoNext.Name = "RdoNext"
        Me.RdoNext.Size = New System.Drawing.Size(267, 32)
        Me.RdoNext.TabIndex = 2
        Me.RdoNext.Text = "次のアカウントとパスワードでログオンする"
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(64, 152)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(64, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "アカウント名"
        '
        'TxtAccount
        '
        Me.TxtAccount.Enabled = False
        Me.TxtAccount.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtAccount.Location = New System.Drawing.Point(128, 152)
        Me.TxtAccount.Name = "TxtAccount"
        Me.TxtAccount.Size = New System.Drawing.Size(200, 22)
        Me.TxtAccount.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(64, 184)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 24)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "パスワード"
        '
        'BtnOK
        '
        Me.BtnOK.BackColor = System.Drawing.Color.Gainsboro
        Me.BtnOK.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnOK.Location = New System.Drawing.Point(160, 216)
        Me.BtnOK.Name = "BtnOK"
        Me.BtnOK.Size = New System.Drawing.Size(80, 24)
        Me.BtnOK.TabIndex = 7
        Me.BtnOK.Text = "OK"
        Me.BtnOK.UseVisualStyleBackColor = False
        '
        'BtnCancel
        '
        Me.BtnCancel.BackColor = System.Drawing.Color.Gainsboro
        Me.BtnCancel.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnCancel.Location = New System.Drawing.Point(248, 216)
        Me.BtnCancel.Name = "BtnCancel"
        Me.BtnCancel.Size = New System.Drawing.Size(80, 24)
        Me.BtnCancel.TabIndex = 8
        Me.BtnCancel.Text = "キャンセル"
        Me.BtnCancel.UseVisualStyleBackColor = False
        '
        'chkPopBefore
        '
        Me.chkPopBefore.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.chkPopBefore.Location = New System.Drawing.Point(16, 16)
        Me.chkPopBefore.Name = "chkPopBefore"
        Me.chkPopBefore.Size = New System.Drawing.Size(232, 24)
        Me.chkPopBefore.TabIndex = 20
        Me.chkPopBefore.Text = "POP before SMTP認証"
        '
        'txtPassword
        '
        Me.txtPassword.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtPassword.Location = New System.Drawing.Point(128, 180)
        Me.txtPassword.Name = "txtPassword"
        Me.txtPassword.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPassword.Size = New System.Drawing.Size(200, 22)
        Me.txtPassword.TabIndex = 82
        '
        'frmSMTPAuth
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ClientSize = New System.Drawing.Size(368, 272)
        Me.Controls.Add(Me.txtPassword)
        Me.Controls.Add(Me.chkPopBefore)
        Me.Controls.Add(Me.BtnCancel)
        Me.Controls.Add(Me.BtnOK)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.TxtAccount)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.RdoNext)
        Me.Controls.Add(Me.RdoPOP)
        Me.Controls.Add(Me.ChkSMTPAuth)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSMTPAuth"
        Me.Text = "【送信サーバ詳細設定】"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
