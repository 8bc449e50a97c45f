<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FormMain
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormMain))
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ファイルFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ステージ選択SToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.閉じるCToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.問題一覧LToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ツールTStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ソフトウェアキーボードKToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ヘルプHToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.操作説明MToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.バージョン情報ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LblCorner = New System.Windows.Forms.Label()
        Me.HSBProcess = New System.Windows.Forms.HScrollBar()
        Me.BtnSetQuestion = New System.Windows.Forms.Button()
        Me.VSBProcess = New System.Windows.Forms.VScrollBar()
        Me.PicProcess = New System.Windows.Forms.PictureBox()
        Me.LblProcess = New System.Windows.Forms.Label()
        Me.StatusStrip1 = New System.Windows.Forms.StatusStrip()
        Me.TsslQCount = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TsslCorrect = New System.Windows.Forms.ToolStripStatusLabel()
        Me.TsslIncorrect = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PicNote = New System.Windows.Forms.PictureBox()
        Me.LblDmy = New System.Windows.Forms.Label()
        Me.PicAdvice = New System.Windows.Forms.PictureBox()
        Me.LblRemain = New System.Windows.Forms.Label()
        Me.LblAdv = New System.Windows.Forms.Label()
        Me.LblAns = New System.Windows.Forms.Label()
        Me.TxtMyAns = New System.Windows.Forms.TextBox()
        Me.BtnJudge = New System.Windows.Forms.Button()
        Me.BtnNext = New System.Windows.Forms.Button()
        Me.MenuStrip1.SuspendLayout()
        CType(Me.PicProcess, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.StatusStrip1.SuspendLayout()
        CType(Me.PicNote, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PicAdvice, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ファイルFToolStripMenuItem, Me.ツールTStripMenuItem1, Me.ヘルプHToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(8, 4, 0, 4)
        Me.MenuStrip1.Size = New System.Drawing.Size(932, 27)
        Me.MenuStrip1.TabIndex = 253
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ファイルFToolStripMenuItem
        '
        Me.ファイルFToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ステージ選択SToolStripMenuItem, Me.閉じるCToolStripMenuItem, Me.ToolStripSeparator1, Me.問題一覧LToolStripMenuItem})
        Me.ファイルFToolStripMenuItem.Name = "ファイルFToolStripMenuItem"
        Me.ファイルFToolStripMenuItem.Size = New System.Drawing.Size(67, 19)
        Me.ファイルFToolStripMenuItem.Text = "ファイル(&F)"
        '
        'ステージ選択SToolStripMenuItem
        '
        Me.ステージ選択SToolStripMenuItem.Name = "ステージ選択SToolStripMenuItem"
        Me.ステージ選択SToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.ステージ選択SToolStripMenuItem.Text = "ステージ選択(&S)"
        '
        '閉じるCToolStripMenuItem
        '
        Me.閉じるCToolStripMenuItem.Name = "閉じるCToolStripMenuItem"
        Me.閉じるCToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.閉じるCToolStripMenuItem.Text = "閉じる(&C)"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(145, 6)
        '
        '問題一覧LToolStripMenuItem
        '
        Me.問題一覧LToolStripMenuItem.Name = "問題一覧LToolStripMenuItem"
        Me.問題一覧LToolStripMenuItem.Size = New System.Drawing.Size(148, 22)
        Me.問題一覧LToolStripMenuItem.Text = "問題一覧(&L)"
        '
        'ツールTStripMenuItem1
        '
        Me.ツールTStripMenuItem1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ソフトウェアキーボードKToolStripMenuItem})
        Me.ツールTStripMenuItem1.Name = "ツールTStripMenuItem1"
        Me.ツールTStripMenuItem1.Size = New System.Drawing.Size(60, 19)
        Me.ツールTStripMenuItem1.Text = "ツール(&T)"
        '
        'ソフトウェアキーボードKToolStripMenuItem
        '
        Me.ソフトウェアキーボードKToolStripMenuItem.Name = "ソフトウェアキーボードKToolStripMenuItem"
        Me.ソフトウェアキーボードKToolStripMenuItem.Size = New System.Drawing.Size(182, 22)
        Me.ソフトウェアキーボードKToolStripMenuItem.Text = "ソフトウェアキーボード(&K)"
        '
        'ヘルプHToolStripMenuItem
        '
        Me.ヘルプHToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.操作説明MToolStripMenuItem, Me.バージョン情報ToolStripMenuItem})
        Me.ヘルプHToolStripMenuItem.Name = "ヘルプHToolStripMenuItem"
        Me.ヘルプHToolStripMenuItem.Size = New System.Drawing.Size(65, 19)
        Me.ヘルプHToolStripMenuItem.Text = "ヘルプ(&H)"
        '
        '操作説明MToolStripMenuItem
        '
        Me.操作説明MToolStripMenuItem.Name = "操作説明MToolStripMenuItem"
        Me.操作説明MToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.操作説明MToolStripMenuItem.Text = "操作説明(&M)"
        '
        'バージョン情報ToolStripMenuItem
        '
        Me.バージョン情報ToolStripMenuItem.Name = "バージョン情報ToolStripMenuItem"
        Me.バージョン情報ToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.バージョン情報ToolStripMenuItem.Text = "バージョン情報 (&A)"
        '
        'LblCorner
        '
        Me.LblCorner.AutoSize = True
        Me.LblCorner.Location = New System.Drawing.Point(199, 334)
        Me.LblCorner.Name = "LblCorner"
        Me.LblCorner.Size = New System.Drawing.Size(64, 18)
        Me.LblCorner.TabIndex = 269
        Me.LblCorner.Text = "LblCorner"
        '
        'HSBProcess
        '
        Me.HSBProcess.Location = New System.Drawing.Point(13, 400)
        Me.HSBProcess.Name = "HSBProcess"
        Me.HSBProcess.Size = New System.Drawing.Size(297, 20)
        Me.HSBProcess.TabIndex = 268
        '
        'BtnSetQuestion
        '
        Me.BtnSetQuestion.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnSetQuestion.Location = New System.Drawing.Point(12, 38)
        Me.BtnSetQuestion.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnSetQuestion.Name = "BtnSetQuestion"
        Me.BtnSetQuestion.Size = New System.Drawing.Size(70, 25)
        Me.BtnSetQuestion.TabIndex = 255
        Me.BtnSetQuestion.Text = "出　題"
        Me.BtnSetQuestion.UseVisualStyleBackColor = True
        '
        'VSBProcess
        '
        Me.VSBProcess.LargeChange = 1
        Me.VSBProcess.Location = New System.Drawing.Point(307, 101)
        Me.VSBProcess.Name = "VSBProcess"
        Me.VSBProcess.Size = New System.Drawing.Size(20, 294)
        Me.VSBProcess.TabIndex = 264
        '
        'PicProcess
        '
        Me.PicProcess.BackColor = System.Drawing.SystemColors.Window
        Me.PicProcess.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicProcess.Location = New System.Drawing.Point(12, 100)
        Me.PicProcess.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.PicProcess.Name = "PicProcess"
        Me.PicProcess.Size = New System.Drawing.Size(317, 321)
        Me.PicProcess.TabIndex = 263
        Me.PicProcess.TabStop = False
        '
        'LblProcess
        '
        Me.LblProcess.AutoSize = True
        Me.LblProcess.Location = New System.Drawing.Point(10, 78)
        Me.LblProcess.Name = "LblProcess"
        Me.LblProcess.Size = New System.Drawing.Size(56, 18)
        Me.LblProcess.TabIndex = 272
        Me.LblProcess.Text = "計算過程"
        '
        'StatusStrip1
        '
        Me.StatusStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsslQCount, Me.TsslCorrect, Me.TsslIncorrect})
        Me.StatusStrip1.Location = New System.Drawing.Point(0, 445)
        Me.StatusStrip1.Name = "StatusStrip1"
        Me.StatusStrip1.Size = New System.Drawing.Size(932, 22)
        Me.StatusStrip1.TabIndex = 276
        Me.StatusStrip1.Text = "StatusStrip1"
        '
        'TsslQCount
        '
        Me.TsslQCount.Name = "TsslQCount"
        Me.TsslQCount.Size = New System.Drawing.Size(43, 17)
        Me.TsslQCount.Text = "問題数"
        '
        'TsslCorrect
        '
        Me.TsslCorrect.Name = "TsslCorrect"
        Me.TsslCorrect.Size = New System.Drawing.Size(43, 17)
        Me.TsslCorrect.Text = "正答数"
        '
        'TsslIncorrect
        '
        Me.TsslIncorrect.Name = "TsslIncorrect"
        Me.TsslIncorrect.Size = New System.Drawing.Size(43, 17)
        Me.TsslIncorrect.Text = "誤答数"
        '
        'PicNote
        '
        Me.PicNote.BackColor = System.Drawing.SystemColors.Window
        Me.PicNote.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicNote.Location = New System.Drawing.Point(142, 59)
        Me.PicNote.Name = "PicNote"
        Me.PicNote.Size = New System.Drawing.Size(100, 50)
        Me.PicNote.TabIndex = 277
        Me.PicNote.TabStop = False
        '
        'LblDmy
        '
        Me.LblDmy.AutoSize = True
        Me.LblDmy.Location = New System.Drawing.Point(497, 309)
        Me.LblDmy.Name = "LblDmy"
        Me.LblDmy.Size = New System.Drawing.Size(53, 18)
        Me.LblDmy.TabIndex = 287
        Me.LblDmy.Text = "LblDmy"
        '
        'PicAdvice
        '
        Me.PicAdvice.BackColor = System.Drawing.SystemColors.Window
        Me.PicAdvice.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PicAdvice.Location = New System.Drawing.Point(345, 100)
        Me.PicAdvice.Name = "PicAdvice"
        Me.PicAdvice.Size = New System.Drawing.Size(300, 180)
        Me.PicAdvice.TabIndex = 286
        Me.PicAdvice.TabStop = False
        '
        'LblRemain
        '
        Me.LblRemain.AutoSize = True
        Me.LblRemain.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LblRemain.Location = New System.Drawing.Point(392, 373)
        Me.LblRemain.Name = "LblRemain"
        Me.LblRemain.Size = New System.Drawing.Size(69, 18)
        Me.LblRemain.TabIndex = 285
        Me.LblRemain.Text = "LblRemain"
        '
        'LblAdv
        '
        Me.LblAdv.AutoSize = True
        Me.LblAdv.Location = New System.Drawing.Point(349, 81)
        Me.LblAdv.Name = "LblAdv"
        Me.LblAdv.Size = New System.Drawing.Size(68, 18)
        Me.LblAdv.TabIndex = 284
        Me.LblAdv.Text = "アドバイス"
        '
        'LblAns
        '
        Me.LblAns.AutoSize = True
        Me.LblAns.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.LblAns.Location = New System.Drawing.Point(342, 373)
        Me.LblAns.Name = "LblAns"
        Me.LblAns.Size = New System.Drawing.Size(44, 18)
        Me.LblAns.TabIndex = 283
        Me.LblAns.Text = "解答欄"
        '
        'TxtMyAns
        '
        Me.TxtMyAns.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.TxtMyAns.Location = New System.Drawing.Point(345, 395)
        Me.TxtMyAns.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.TxtMyAns.Name = "TxtMyAns"
        Me.TxtMyAns.Size = New System.Drawing.Size(222, 25)
        Me.TxtMyAns.TabIndex = 282
        '
        'BtnJudge
        '
        Me.BtnJudge.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnJudge.Location = New System.Drawing.Point(421, 302)
        Me.BtnJudge.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnJudge.Name = "BtnJudge"
        Me.BtnJudge.Size = New System.Drawing.Size(70, 25)
        Me.BtnJudge.TabIndex = 281
        Me.BtnJudge.Text = "解　答"
        Me.BtnJudge.UseVisualStyleBackColor = True
        '
        'BtnNext
        '
        Me.BtnNext.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.BtnNext.Location = New System.Drawing.Point(345, 302)
        Me.BtnNext.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.BtnNext.Name = "BtnNext"
        Me.BtnNext.Size = New System.Drawing.Size(70, 25)
        Me.BtnNext.TabIndex = 280
        Me.BtnNext.Text = "次　へ"
        Me.BtnNext.UseVisualStyleBackColor = True
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(932, 467)
        Me.Controls.Add(Me.LblDmy)
        Me.Controls.Add(Me.PicAdvice)
        Me.Controls.Add(Me.LblRemain)
        Me.Controls.Add(Me.LblAdv)
        Me.Controls.Add(Me.LblAns)
        Me.Controls.Add(Me.TxtMyAns)
        Me.Controls.Add(Me.BtnJudge)
        Me.Controls.Add(Me.BtnNext)
        Me.Controls.Add(Me.PicNote)
        Me.Controls.Add(Me.StatusStrip1)
        Me.Controls.Add(Me.LblProcess)
        Me.Controls.Add(Me.LblCorner)
        Me.Controls.Add(Me.HSBProcess)
        Me.Controls.Add(Me.BtnSetQuestion)
        Me.Controls.Add(Me.VSBProcess)
        Me.Controls.Add(Me.PicProcess)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "FormMain"
        Me.Text = "平方根指南"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        CType(Me.PicProcess, System.ComponentModel.ISupportInitialize).EndInit()
        Me.StatusStrip1.ResumeLayout(False)
        Me.StatusStrip1.PerformLayout()
        CType(Me.PicNote, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PicAdvice, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents ファイルFToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ステージ選択SToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 閉じるCToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ツールTStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents ソフトウェアキーボードKToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ヘルプHToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents 操作説明MToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents バージョン情報ToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents LblCorner As Label
    Friend WithEvents HSBProcess As HScrollBar
    Friend WithEvents BtnSetQuestion As Button
    Friend WithEvents VSBProcess As VScrollBar
    Friend WithEvents PicProcess As PictureBox
    Friend WithEvents LblProcess As Label
    Friend WithEvents StatusStrip1 As StatusStrip
    Friend WithEvents TsslQCount As ToolStripStatusLabel
    Friend WithEvents TsslCorrect As ToolStripStatusLabel
    Friend WithEvents TsslIncorrect As ToolStripStatusLabel
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents 問題一覧LToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents PicNote As PictureBox
    Friend WithEvents LblDmy As Label
    Friend WithEvents PicAdvice As PictureBox
    Friend WithEvents LblRemain As Label
    Friend WithEvents LblAdv As Label
    Friend WithEvents LblAns As Label
    Friend WithEvents TxtMyAns As TextBox
    Friend WithEvents BtnJudge As Button
    Friend WithEvents BtnNext As Button
End Class
