<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NotInstalledForm
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso _components IsNot Nothing Then
                _components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private _components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LinkLabelMicrosoftEdge = New System.Windows.Forms.LinkLabel()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.ButtonClose = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(13, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(335, 16)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Webブラウザー（Microsoft Edge)を更新してください。"
        '
        'LinkLabelMicrosoftEdge
        '
        Me.LinkLabelMicrosoftEdge.AutoSize = True
        Me.LinkLabelMicrosoftEdge.Location = New System.Drawing.Point(13, 40)
        Me.LinkLabelMicrosoftEdge.Name = "LinkLabelMicrosoftEdge"
        Me.LinkLabelMicrosoftEdge.Size = New System.Drawing.Size(203, 16)
        Me.LinkLabelMicrosoftEdge.TabIndex = 1
        Me.LinkLabelMicrosoftEdge.TabStop = True
        Me.LinkLabelMicrosoftEdge.Text = "Microsoft公式Edge配布サイト"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(13, 72)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(449, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "「Beta チャネル」またはそれ以外のチャネルからインストールしてください。"
        '
        'ButtonClose
        '
        Me.ButtonClose.Location = New System.Drawing.Point(387, 115)
        Me.ButtonClose.Name = "ButtonClose"
        Me.ButtonClose.Size = New System.Drawing.Size(75, 23)
        Me.ButtonClose.TabIndex = 3
        Me.ButtonClose.TabStop = False
        Me.ButtonClose.Text = "終了"
        Me.ButtonClose.UseVisualStyleBackColor = True
        '
        'FormNotInstalled
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(9.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(474, 151)
        Me.Controls.Add(Me.ButtonClose)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.LinkLabelMicrosoftEdge)
        Me.Controls.Add(Me.Label1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MaximumSize = New System.Drawing.Size(490, 190)
        Me.MinimizeBox = False
        Me.MinimumSize = New System.Drawing.Size(490, 190)
        Me.Name = "FormNotInstalled"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "EvteZo"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Label1 As Label
    Friend WithEvents LinkLabelMicrosoftEdge As LinkLabel
    Friend WithEvents Label2 As Label
    Friend WithEvents ButtonClose As Button
End Class
