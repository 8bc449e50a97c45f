<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form2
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
        Me.GbStage = New System.Windows.Forms.GroupBox()
        Me.rbStage10 = New System.Windows.Forms.RadioButton()
        Me.rbStage9 = New System.Windows.Forms.RadioButton()
        Me.rbStage8 = New System.Windows.Forms.RadioButton()
        Me.rbStage7 = New System.Windows.Forms.RadioButton()
        Me.rbStage6 = New System.Windows.Forms.RadioButton()
        Me.rbStage5 = New System.Windows.Forms.RadioButton()
        Me.rbStage4 = New System.Windows.Forms.RadioButton()
        Me.rbStage3 = New System.Windows.Forms.RadioButton()
        Me.rbStage2 = New System.Windows.Forms.RadioButton()
        Me.rbStage1 = New System.Windows.Forms.RadioButton()
        Me.BtnStart = New System.Windows.Forms.Button()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GbStage.SuspendLayout()
        Me.SuspendLayout()
        '
        'GbStage
        '
        Me.GbStage.Controls.Add(Me.rbStage10)
        Me.GbStage.Controls.Add(Me.rbStage9)
        Me.GbStage.Controls.Add(Me.rbStage8)
        Me.GbStage.Controls.Add(Me.rbStage7)
        Me.GbStage.Controls.Add(Me.rbStage6)
        Me.GbStage.Controls.Add(Me.rbStage5)
        Me.GbStage.Controls.Add(Me.rbStage4)
        Me.GbStage.Controls.Add(Me.rbStage3)
        Me.GbStage.Controls.Add(Me.rbStage2)
        Me.GbStage.Controls.Add(Me.rbStage1)
        Me.GbStage.Location = New System.Drawing.Point(12, 43)
        Me.GbStage.Name = "GbStage"
        Me.GbStage.Size = New System.Drawing.Size(428, 313)
        Me.GbStage.TabIndex = 10
        Me.GbStage.TabStop = False
        Me.GbStage.Text = "ステージ"
        '
        'rbStage10
        '
        Me.rbStage10.AutoSize = True
        Me.rbStage10.Location = New System.Drawing.Point(27, 276)
        Me.rbStage10.Name = "rbStage10"
        Me.rbStage10.Size = New System.Drawing.Size(382, 22)
        Me.rbStage10.TabIndex = 9
        Me.rbStage10.TabStop = True
        Me.rbStage10.Text = "10  根号をふくむ式のいろいろな計算(分配法則と乗法公式の混合)"
        Me.rbStage10.UseVisualStyleBackColor = True
        '
        'rbStage9
        '
        Me.rbStage9.AutoSize = True
        Me.rbStage9.Location = New System.Drawing.Point(27, 248)
        Me.rbStage9.Name = "rbStage9"
        Me.rbStage9.Size = New System.Drawing.Size(283, 22)
        Me.rbStage9.TabIndex = 8
        Me.rbStage9.TabStop = True
        Me.rbStage9.Text = " 9  根号をふくむ式のいろいろな計算(乗法公式)"
        Me.rbStage9.UseVisualStyleBackColor = True
        '
        'rbStage8
        '
        Me.rbStage8.AutoSize = True
        Me.rbStage8.Location = New System.Drawing.Point(27, 220)
        Me.rbStage8.Name = "rbStage8"
        Me.rbStage8.Size = New System.Drawing.Size(283, 22)
        Me.rbStage8.TabIndex = 7
        Me.rbStage8.TabStop = True
        Me.rbStage8.Text = " 8  根号をふくむ式のいろいろな計算(分配法則)"
        Me.rbStage8.UseVisualStyleBackColor = True
        '
        'rbStage7
        '
        Me.rbStage7.AutoSize = True
        Me.rbStage7.Location = New System.Drawing.Point(27, 192)
        Me.rbStage7.Name = "rbStage7"
        Me.rbStage7.Size = New System.Drawing.Size(165, 22)
        Me.rbStage7.TabIndex = 6
        Me.rbStage7.TabStop = True
        Me.rbStage7.Text = " 7  根号をふくむ式の加減"
        Me.rbStage7.UseVisualStyleBackColor = True
        '
        'rbStage6
        '
        Me.rbStage6.AutoSize = True
        Me.rbStage6.Location = New System.Drawing.Point(27, 164)
        Me.rbStage6.Name = "rbStage6"
        Me.rbStage6.Size = New System.Drawing.Size(165, 22)
        Me.rbStage6.TabIndex = 5
        Me.rbStage6.TabStop = True
        Me.rbStage6.Text = " 6  根号をふくむ式の除法"
        Me.rbStage6.UseVisualStyleBackColor = True
        '
        'rbStage5
        '
        Me.rbStage5.AutoSize = True
        Me.rbStage5.Location = New System.Drawing.Point(27, 136)
        Me.rbStage5.Name = "rbStage5"
        Me.rbStage5.Size = New System.Drawing.Size(117, 22)
        Me.rbStage5.TabIndex = 4
        Me.rbStage5.TabStop = True
        Me.rbStage5.Text = " 5  分母の有理化"
        Me.rbStage5.UseVisualStyleBackColor = True
        '
        'rbStage4
        '
        Me.rbStage4.AutoSize = True
        Me.rbStage4.Location = New System.Drawing.Point(27, 108)
        Me.rbStage4.Name = "rbStage4"
        Me.rbStage4.Size = New System.Drawing.Size(165, 22)
        Me.rbStage4.TabIndex = 3
        Me.rbStage4.TabStop = True
        Me.rbStage4.Text = " 4  根号をふくむ式の乗法"
        Me.rbStage4.UseVisualStyleBackColor = True
        '
        'rbStage3
        '
        Me.rbStage3.AutoSize = True
        Me.rbStage3.Location = New System.Drawing.Point(27, 80)
        Me.rbStage3.Name = "rbStage3"
        Me.rbStage3.Size = New System.Drawing.Size(189, 22)
        Me.rbStage3.TabIndex = 2
        Me.rbStage3.TabStop = True
        Me.rbStage3.Text = " 3  平方因数を根号の外に出す"
        Me.rbStage3.UseVisualStyleBackColor = True
        '
        'rbStage2
        '
        Me.rbStage2.AutoSize = True
        Me.rbStage2.Location = New System.Drawing.Point(27, 52)
        Me.rbStage2.Name = "rbStage2"
        Me.rbStage2.Size = New System.Drawing.Size(129, 22)
        Me.rbStage2.TabIndex = 1
        Me.rbStage2.TabStop = True
        Me.rbStage2.Text = " 2  平方根の積と商"
        Me.rbStage2.UseVisualStyleBackColor = True
        '
        'rbStage1
        '
        Me.rbStage1.AutoSize = True
        Me.rbStage1.Location = New System.Drawing.Point(27, 24)
        Me.rbStage1.Name = "rbStage1"
        Me.rbStage1.Size = New System.Drawing.Size(117, 22)
        Me.rbStage1.TabIndex = 0
        Me.rbStage1.TabStop = True
        Me.rbStage1.Text = " 1  平方根の定義"
        Me.rbStage1.UseVisualStyleBackColor = True
        '
        'BtnStart
        '
        Me.BtnStart.Location = New System.Drawing.Point(12, 12)
        Me.BtnStart.Name = "BtnStart"
        Me.BtnStart.Size = New System.Drawing.Size(75, 25)
        Me.BtnStart.TabIndex = 11
        Me.BtnStart.Text = "Start"
        Me.BtnStart.UseVisualStyleBackColor = True
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(446, 51)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox1.Size = New System.Drawing.Size(340, 383)
        Me.TextBox1.TabIndex = 12
        '
        'Form2
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(798, 446)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.BtnStart)
        Me.Controls.Add(Me.GbStage)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "Form2"
        Me.Text = "Form2"
        Me.GbStage.ResumeLayout(False)
        Me.GbStage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GbStage As GroupBox
    Friend WithEvents rbStage10 As RadioButton
    Friend WithEvents rbStage9 As RadioButton
    Friend WithEvents rbStage8 As RadioButton
    Friend WithEvents rbStage7 As RadioButton
    Friend WithEvents rbStage6 As RadioButton
    Friend WithEvents rbStage5 As RadioButton
    Friend WithEvents rbStage4 As RadioButton
    Friend WithEvents rbStage3 As RadioButton
    Friend WithEvents rbStage2 As RadioButton
    Friend WithEvents rbStage1 As RadioButton
    Friend WithEvents BtnStart As Button
    Friend WithEvents TextBox1 As TextBox
End Class
