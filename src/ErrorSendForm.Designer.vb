<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ErrorSendForm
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.cmdEnd = New System.Windows.Forms.Button()
        Me.cmdSendErrLog = New System.Windows.Forms.Button()
        Me.txtErrLog = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'cmdEnd
        '
        Me.cmdEnd.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEnd.Location = New System.Drawing.Point(12, 520)
        Me.cmdEnd.Name = "cmdEnd"
        Me.cmdEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEnd.Size = New System.Drawing.Size(100, 30)
        Me.cmdEnd.TabIndex = 4
        Me.cmdEnd.Text = "強制終了"
        Me.cmdEnd.UseVisualStyleBackColor = True
        '
        'cmdSendErrLog
        '
        Me.cmdSendErrLog.BackColor = System.Drawing.SystemColors.Control
        Me.cmdSendErrLog.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdSendErrLog.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdSendErrLog.Location = New System.Drawing.Point(672, 520)
        Me.cmdSendErrLog.Name = "cmdSendErrLog"
        Me.cmdSendErrLog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdSendErrLog.Size = New System.Drawing.Size(100, 30)
        Me.cmdSendErrLog.TabIndex = 3
        Me.cmdSendErrLog.Text = "エラー送信する"
        Me.cmdSendErrLog.UseVisualStyleBackColor = True
        '
        'txtErrLog
        '
        Me.txtErrLog.AcceptsReturn = True
        Me.txtErrLog.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.txtErrLog.BackColor = System.Drawing.SystemColors.Window
        Me.txtErrLog.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtErrLog.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.txtErrLog.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtErrLog.Location = New System.Drawing.Point(12, 12)
        Me.txtErrLog.MaxLength = 0
        Me.txtErrLog.Multiline = True
        Me.txtErrLog.Name = "txtErrLog"
        Me.txtErrLog.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtErrLog.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.txtErrLog.Size = New System.Drawing.Size(760, 502)
        Me.txtErrLog.TabIndex = 5
        Me.txtErrLog.WordWrap = False
        '
        'frmErrorSend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(784, 562)
        Me.Controls.Add(Me.cmdEnd)
        Me.Controls.Add(Me.cmdSendErrLog)
        Me.Controls.Add(Me.txtErrLog)
        Me.MinimizeBox = False
        Me.Name = "frmErrorSend"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "エラー内容"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmdEnd As Button
    Friend WithEvents cmdSendErrLog As Button
    Friend WithEvents txtErrLog As TextBox
End Class
