<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class 設定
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(設定))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton_ROM高速 = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.RadioButton_ROM中速 = New System.Windows.Forms.RadioButton()
        Me.RadioButton_ROM低速 = New System.Windows.Forms.RadioButton()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton_ROMTITLE = New System.Windows.Forms.RadioButton()
        Me.RadioButton_TITLE = New System.Windows.Forms.RadioButton()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton_ROM高速)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.RadioButton_ROM中速)
        Me.GroupBox2.Controls.Add(Me.RadioButton_ROM低速)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox2.Location = New System.Drawing.Point(12, 90)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(316, 120)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "ROM吸い出し設定"
        '
        'RadioButton_ROM高速
        '
        Me.RadioButton_ROM高速.AutoSize = True
        Me.RadioButton_ROM高速.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton_ROM高速.Location = New System.Drawing.Point(6, 82)
        Me.RadioButton_ROM高速.Name = "RadioButton_ROM高速"
        Me.RadioButton_ROM高速.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton_ROM高速.TabIndex = 2
        Me.RadioButton_ROM高速.Text = "高速"
        Me.RadioButton_ROM高速.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(59, 84)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(185, 24)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "吸い出す速度は速くなりますが、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "CRC32不一致になりやすいです。"
        '
        'RadioButton_ROM中速
        '
        Me.RadioButton_ROM中速.AutoSize = True
        Me.RadioButton_ROM中速.Checked = True
        Me.RadioButton_ROM中速.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton_ROM中速.Location = New System.Drawing.Point(6, 50)
        Me.RadioButton_ROM中速.Name = "RadioButton_ROM中速"
        Me.RadioButton_ROM中速.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton_ROM中速.TabIndex = 1
        Me.RadioButton_ROM中速.TabStop = True
        Me.RadioButton_ROM中速.Text = "中速"
        Me.RadioButton_ROM中速.UseVisualStyleBackColor = True
        '
        'RadioButton_ROM低速
        '
        Me.RadioButton_ROM低速.AutoSize = True
        Me.RadioButton_ROM低速.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton_ROM低速.Location = New System.Drawing.Point(6, 18)
        Me.RadioButton_ROM低速.Name = "RadioButton_ROM低速"
        Me.RadioButton_ROM低速.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton_ROM低速.TabIndex = 0
        Me.RadioButton_ROM低速.Text = "低速"
        Me.RadioButton_ROM低速.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(59, 52)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(197, 12)
        Me.Label5.TabIndex = 6
        Me.Label5.Text = "通常はこちらに設定してください。"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(59, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(161, 24)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "CRC32不一致となる場合、" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "こちらに設定してください。"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton_ROMTITLE)
        Me.GroupBox1.Controls.Add(Me.RadioButton_TITLE)
        Me.GroupBox1.ForeColor = System.Drawing.Color.Blue
        Me.GroupBox1.Location = New System.Drawing.Point(12, 12)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(316, 72)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "保存ファイル名"
        '
        'RadioButton_ROMTITLE
        '
        Me.RadioButton_ROMTITLE.AutoSize = True
        Me.RadioButton_ROMTITLE.Checked = True
        Me.RadioButton_ROMTITLE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton_ROMTITLE.Location = New System.Drawing.Point(6, 40)
        Me.RadioButton_ROMTITLE.Name = "RadioButton_ROMTITLE"
        Me.RadioButton_ROMTITLE.Size = New System.Drawing.Size(112, 16)
        Me.RadioButton_ROMTITLE.TabIndex = 1
        Me.RadioButton_ROMTITLE.TabStop = True
        Me.RadioButton_ROMTITLE.Text = "ROMタイトルと同じ"
        Me.RadioButton_ROMTITLE.UseVisualStyleBackColor = True
        '
        'RadioButton_TITLE
        '
        Me.RadioButton_TITLE.AutoSize = True
        Me.RadioButton_TITLE.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RadioButton_TITLE.Location = New System.Drawing.Point(6, 18)
        Me.RadioButton_TITLE.Name = "RadioButton_TITLE"
        Me.RadioButton_TITLE.Size = New System.Drawing.Size(87, 16)
        Me.RadioButton_TITLE.TabIndex = 0
        Me.RadioButton_TITLE.Text = "タイトルと同じ"
        Me.RadioButton_TITLE.UseVisualStyleBackColor = True
        '
        '設定
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(342, 223)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "設定"
        Me.Text = "設定"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_ROM高速 As System.Windows.Forms.RadioButton
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents RadioButton_ROM中速 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_ROM低速 As System.Windows.Forms.RadioButton
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton_ROMTITLE As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton_TITLE As System.Windows.Forms.RadioButton
End Class
