<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmCenterLine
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmCenterLine))
        Me.cmdCan = New System.Windows.Forms.Button()
        Me.cmdOK = New System.Windows.Forms.Button()
        Me.CHK1 = New System.Windows.Forms.CheckBox()
        Me.LB1 = New System.Windows.Forms.Label()
        Me.TB1 = New System.Windows.Forms.TextBox()
        Me.LB2 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'cmdCan
        '
        Me.cmdCan.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCan.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCan.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCan.Location = New System.Drawing.Point(128, 46)
        Me.cmdCan.Name = "cmdCan"
        Me.cmdCan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCan.Size = New System.Drawing.Size(81, 36)
        Me.cmdCan.TabIndex = 26
        Me.cmdCan.Text = "終了"
        Me.cmdCan.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(23, 46)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 36)
        Me.cmdOK.TabIndex = 25
        Me.cmdOK.Text = "実行"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'CHK1
        '
        Me.CHK1.AutoSize = True
        Me.CHK1.Location = New System.Drawing.Point(23, 18)
        Me.CHK1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.CHK1.Name = "CHK1"
        Me.CHK1.Size = New System.Drawing.Size(93, 16)
        Me.CHK1.TabIndex = 27
        Me.CHK1.Text = "仮想線を作図"
        Me.CHK1.UseVisualStyleBackColor = True
        '
        'LB1
        '
        Me.LB1.AutoSize = True
        Me.LB1.Enabled = False
        Me.LB1.Location = New System.Drawing.Point(130, 19)
        Me.LB1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LB1.Name = "LB1"
        Me.LB1.Size = New System.Drawing.Size(35, 12)
        Me.LB1.TabIndex = 28
        Me.LB1.Text = "倍率："
        Me.LB1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TB1
        '
        Me.TB1.Enabled = False
        Me.TB1.Location = New System.Drawing.Point(160, 17)
        Me.TB1.Margin = New System.Windows.Forms.Padding(2, 2, 2, 2)
        Me.TB1.Name = "TB1"
        Me.TB1.Size = New System.Drawing.Size(30, 19)
        Me.TB1.TabIndex = 29
        Me.TB1.Text = "10"
        Me.TB1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LB2
        '
        Me.LB2.AutoSize = True
        Me.LB2.Enabled = False
        Me.LB2.Location = New System.Drawing.Point(192, 19)
        Me.LB2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.LB2.Name = "LB2"
        Me.LB2.Size = New System.Drawing.Size(17, 12)
        Me.LB2.TabIndex = 30
        Me.LB2.Text = "倍"
        Me.LB2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'frmCenterLine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(231, 93)
        Me.Controls.Add(Me.LB2)
        Me.Controls.Add(Me.TB1)
        Me.Controls.Add(Me.LB1)
        Me.Controls.Add(Me.CHK1)
        Me.Controls.Add(Me.cmdCan)
        Me.Controls.Add(Me.cmdOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCenterLine"
        Me.Text = "中心線作図"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents cmdCan As System.Windows.Forms.Button
    Public WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents CHK1 As System.Windows.Forms.CheckBox
    Friend WithEvents LB1 As System.Windows.Forms.Label
    Friend WithEvents TB1 As System.Windows.Forms.TextBox
    Friend WithEvents LB2 As System.Windows.Forms.Label
End Class
