<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKaniPass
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

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblProductID = New System.Windows.Forms.Label
        Me.lblFreeDay = New System.Windows.Forms.Label
        Me.cmdMemberHP = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtPass = New System.Windows.Forms.TextBox
        Me.cmdToroku = New System.Windows.Forms.Button
        Me.cmdShiyou = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblProductID
        '
        Me.lblProductID.AutoSize = True
        Me.lblProductID.Location = New System.Drawing.Point(12, 15)
        Me.lblProductID.Name = "lblProductID"
        Me.lblProductID.Text = "製品ID："
        '
        'lblFreeDay
        '
        Me.lblFreeDay.AutoSize = True
        Me.lblFreeDay.Location = New System.Drawing.Point(12, 45)
        Me.lblFreeDay.Name = "lblFreeDay"
        Me.lblFreeDay.Text = ""
        '
        'cmdMemberHP
        '
        Me.cmdMemberHP.Location = New System.Drawing.Point(250, 8)
        Me.cmdMemberHP.Name = "cmdMemberHP"
        Me.cmdMemberHP.Size = New System.Drawing.Size(150, 30)
        Me.cmdMemberHP.TabIndex = 3
        Me.cmdMemberHP.Text = "パスワード取得(&H)"
        Me.cmdMemberHP.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.Text = "パスワード"
        '
        'txtPass
        '
        Me.txtPass.Location = New System.Drawing.Point(100, 77)
        Me.txtPass.Name = "txtPass"
        Me.txtPass.PasswordChar = Global.Microsoft.VisualBasic.ChrW(42)
        Me.txtPass.Size = New System.Drawing.Size(200, 22)
        Me.txtPass.TabIndex = 0
        '
        'cmdToroku
        '
        Me.cmdToroku.Location = New System.Drawing.Point(310, 72)
        Me.cmdToroku.Name = "cmdToroku"
        Me.cmdToroku.Size = New System.Drawing.Size(90, 30)
        Me.cmdToroku.TabIndex = 1
        Me.cmdToroku.Text = "登録(&R)"
        Me.cmdToroku.UseVisualStyleBackColor = True
        '
        'cmdShiyou
        '
        Me.cmdShiyou.Location = New System.Drawing.Point(310, 115)
        Me.cmdShiyou.Name = "cmdShiyou"
        Me.cmdShiyou.Size = New System.Drawing.Size(90, 30)
        Me.cmdShiyou.TabIndex = 2
        Me.cmdShiyou.Text = "試用(&T)"
        Me.cmdShiyou.UseVisualStyleBackColor = True
        '
        'frmKaniPass
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(414, 157)
        Me.Controls.Add(Me.lblProductID)
        Me.Controls.Add(Me.lblFreeDay)
        Me.Controls.Add(Me.cmdMemberHP)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtPass)
        Me.Controls.Add(Me.cmdToroku)
        Me.Controls.Add(Me.cmdShiyou)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKaniPass"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ライセンス登録"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProductID As System.Windows.Forms.Label
    Friend WithEvents lblFreeDay As System.Windows.Forms.Label
    Friend WithEvents cmdMemberHP As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPass As System.Windows.Forms.TextBox
    Friend WithEvents cmdToroku As System.Windows.Forms.Button
    Friend WithEvents cmdShiyou As System.Windows.Forms.Button
End Class
