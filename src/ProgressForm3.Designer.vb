<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProgressForm3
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
        Me.LblMsg5 = New System.Windows.Forms.Label
        Me.LblMsg4 = New System.Windows.Forms.Label
        Me.LblMsg3 = New System.Windows.Forms.Label
        Me.LblMsg2 = New System.Windows.Forms.Label
        Me.LblMsg1 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'LblMsg5
        '
        Me.LblMsg5.AutoSize = True
        Me.LblMsg5.BackColor = System.Drawing.Color.Transparent
        Me.LblMsg5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMsg5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMsg5.Location = New System.Drawing.Point(13, 132)
        Me.LblMsg5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMsg5.Name = "LblMsg5"
        Me.LblMsg5.Size = New System.Drawing.Size(21, 13)
        Me.LblMsg5.TabIndex = 11
        Me.LblMsg5.Text = "--"
        '
        'LblMsg4
        '
        Me.LblMsg4.AutoSize = True
        Me.LblMsg4.BackColor = System.Drawing.Color.Transparent
        Me.LblMsg4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMsg4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMsg4.Location = New System.Drawing.Point(13, 101)
        Me.LblMsg4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMsg4.Name = "LblMsg4"
        Me.LblMsg4.Size = New System.Drawing.Size(21, 13)
        Me.LblMsg4.TabIndex = 10
        Me.LblMsg4.Text = "--"
        '
        'LblMsg3
        '
        Me.LblMsg3.AutoSize = True
        Me.LblMsg3.BackColor = System.Drawing.Color.Transparent
        Me.LblMsg3.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMsg3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMsg3.Location = New System.Drawing.Point(13, 71)
        Me.LblMsg3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMsg3.Name = "LblMsg3"
        Me.LblMsg3.Size = New System.Drawing.Size(21, 13)
        Me.LblMsg3.TabIndex = 9
        Me.LblMsg3.Text = "--"
        '
        'LblMsg2
        '
        Me.LblMsg2.AutoSize = True
        Me.LblMsg2.BackColor = System.Drawing.Color.Transparent
        Me.LblMsg2.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMsg2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMsg2.Location = New System.Drawing.Point(13, 40)
        Me.LblMsg2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMsg2.Name = "LblMsg2"
        Me.LblMsg2.Size = New System.Drawing.Size(21, 13)
        Me.LblMsg2.TabIndex = 8
        Me.LblMsg2.Text = "--"
        '
        'LblMsg1
        '
        Me.LblMsg1.AutoSize = True
        Me.LblMsg1.BackColor = System.Drawing.Color.Transparent
        Me.LblMsg1.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblMsg1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.LblMsg1.Location = New System.Drawing.Point(13, 9)
        Me.LblMsg1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.LblMsg1.Name = "LblMsg1"
        Me.LblMsg1.Size = New System.Drawing.Size(21, 13)
        Me.LblMsg1.TabIndex = 7
        Me.LblMsg1.Text = "--"
        '
        'ProgressForm3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(584, 161)
        Me.ControlBox = False
        Me.Controls.Add(Me.LblMsg5)
        Me.Controls.Add(Me.LblMsg4)
        Me.Controls.Add(Me.LblMsg3)
        Me.Controls.Add(Me.LblMsg2)
        Me.Controls.Add(Me.LblMsg1)
        Me.DoubleBuffered = True
        Me.Name = "ProgressForm3"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "処理状況3"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LblMsg5 As System.Windows.Forms.Label
    Friend WithEvents LblMsg4 As System.Windows.Forms.Label
    Friend WithEvents LblMsg3 As System.Windows.Forms.Label
    Friend WithEvents LblMsg2 As System.Windows.Forms.Label
    Friend WithEvents LblMsg1 As System.Windows.Forms.Label
End Class
