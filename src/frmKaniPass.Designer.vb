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
        Me.lblProduct = New System.Windows.Forms.Label()
        Me.lblZanDay = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtKey = New System.Windows.Forms.TextBox()
        Me.cmdPass = New System.Windows.Forms.Button()
        Me.lnkMember = New System.Windows.Forms.LinkLabel()
        Me.cmdTrial = New System.Windows.Forms.Button()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lblProduct
        '
        Me.lblProduct.Location = New System.Drawing.Point(12, 12)
        Me.lblProduct.Name = "lblProduct"
        Me.lblProduct.Size = New System.Drawing.Size(420, 20)
        Me.lblProduct.TabIndex = 0
        '
        'lblZanDay
        '
        Me.lblZanDay.Location = New System.Drawing.Point(12, 40)
        Me.lblZanDay.Name = "lblZanDay"
        Me.lblZanDay.Size = New System.Drawing.Size(420, 20)
        Me.lblZanDay.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(90, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "認証キー"
        '
        'txtKey
        '
        Me.txtKey.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.txtKey.Location = New System.Drawing.Point(104, 73)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(328, 22)
        Me.txtKey.TabIndex = 3
        '
        'cmdPass
        '
        Me.cmdPass.Location = New System.Drawing.Point(312, 104)
        Me.cmdPass.Name = "cmdPass"
        Me.cmdPass.Size = New System.Drawing.Size(120, 35)
        Me.cmdPass.TabIndex = 4
        Me.cmdPass.Text = "認証(&A)"
        Me.cmdPass.UseVisualStyleBackColor = True
        '
        'lnkMember
        '
        Me.lnkMember.Location = New System.Drawing.Point(12, 112)
        Me.lnkMember.Name = "lnkMember"
        Me.lnkMember.Size = New System.Drawing.Size(290, 20)
        Me.lnkMember.TabIndex = 5
        Me.lnkMember.TabStop = True
        Me.lnkMember.Text = "認証キーの取得 (メンバーHP)"
        '
        'cmdTrial
        '
        Me.cmdTrial.Location = New System.Drawing.Point(184, 152)
        Me.cmdTrial.Name = "cmdTrial"
        Me.cmdTrial.Size = New System.Drawing.Size(120, 35)
        Me.cmdTrial.TabIndex = 6
        Me.cmdTrial.Text = "試用(&T)"
        Me.cmdTrial.UseVisualStyleBackColor = True
        '
        'cmdEnd
        '
        Me.cmdEnd.Location = New System.Drawing.Point(312, 152)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.Size = New System.Drawing.Size(120, 35)
        Me.cmdEnd.TabIndex = 7
        Me.cmdEnd.Text = "終了(&X)"
        Me.cmdEnd.UseVisualStyleBackColor = True
        '
        'frmKaniPass
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(446, 200)
        Me.Controls.Add(Me.lblProduct)
        Me.Controls.Add(Me.lblZanDay)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtKey)
        Me.Controls.Add(Me.cmdPass)
        Me.Controls.Add(Me.lnkMember)
        Me.Controls.Add(Me.cmdTrial)
        Me.Controls.Add(Me.cmdEnd)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmKaniPass"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "ライセンス認証"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents lblZanDay As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents cmdPass As System.Windows.Forms.Button
    Friend WithEvents lnkMember As System.Windows.Forms.LinkLabel
    Friend WithEvents cmdTrial As System.Windows.Forms.Button
    Friend WithEvents cmdEnd As System.Windows.Forms.Button
End Class
