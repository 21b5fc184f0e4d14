<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.txt改項 = New System.Windows.Forms.TextBox()
        Me.txt改行 = New System.Windows.Forms.TextBox()
        Me.TextWmoji = New System.Windows.Forms.TextBox()
        Me.TextHmoji = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txt改項check = New System.Windows.Forms.TextBox()
        Me.txtMusi = New System.Windows.Forms.TextBox()
        Me.txtLineMusi = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnOutFile = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox1.Location = New System.Drawing.Point(20, 214)
        Me.TextBox1.MaxLength = 999999999
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.Size = New System.Drawing.Size(831, 304)
        Me.TextBox1.TabIndex = 0
        Me.TextBox1.Visible = False
        Me.TextBox1.WordWrap = False
        '
        'Button1
        '
        Me.Button1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button1.Location = New System.Drawing.Point(644, 171)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(75, 23)
        Me.Button1.TabIndex = 1
        Me.Button1.Text = "変換"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'TextBox2
        '
        Me.TextBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextBox2.Location = New System.Drawing.Point(20, 13)
        Me.TextBox2.MaxLength = 999999999
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox2.Size = New System.Drawing.Size(616, 181)
        Me.TextBox2.TabIndex = 2
        Me.TextBox2.WordWrap = False
        '
        'txt改項
        '
        Me.txt改項.Location = New System.Drawing.Point(16, 18)
        Me.txt改項.Name = "txt改項"
        Me.txt改項.Size = New System.Drawing.Size(88, 19)
        Me.txt改項.TabIndex = 3
        Me.txt改項.Text = "@pcm"
        '
        'txt改行
        '
        Me.txt改行.Location = New System.Drawing.Point(16, 43)
        Me.txt改行.Name = "txt改行"
        Me.txt改行.Size = New System.Drawing.Size(88, 19)
        Me.txt改行.TabIndex = 4
        Me.txt改行.Text = "@r"
        '
        'TextWmoji
        '
        Me.TextWmoji.Location = New System.Drawing.Point(16, 83)
        Me.TextWmoji.Name = "TextWmoji"
        Me.TextWmoji.Size = New System.Drawing.Size(30, 19)
        Me.TextWmoji.TabIndex = 5
        Me.TextWmoji.Text = "30"
        '
        'TextHmoji
        '
        Me.TextHmoji.Location = New System.Drawing.Point(74, 83)
        Me.TextHmoji.Name = "TextHmoji"
        Me.TextHmoji.Size = New System.Drawing.Size(30, 19)
        Me.TextHmoji.TabIndex = 6
        Me.TextHmoji.Text = "10"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(72, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(17, 12)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "縦"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(16, 68)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(17, 12)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "横"
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button2.Location = New System.Drawing.Point(664, 536)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 8
        Me.Button2.Text = "コピー"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txt改項check
        '
        Me.txt改項check.Location = New System.Drawing.Point(110, 17)
        Me.txt改項check.Name = "txt改項check"
        Me.txt改項check.Size = New System.Drawing.Size(88, 19)
        Me.txt改項check.TabIndex = 3
        Me.txt改項check.Text = "@pcm"
        '
        'txtMusi
        '
        Me.txtMusi.Location = New System.Drawing.Point(110, 43)
        Me.txtMusi.Name = "txtMusi"
        Me.txtMusi.Size = New System.Drawing.Size(88, 19)
        Me.txtMusi.TabIndex = 3
        Me.txtMusi.Text = "@pcm"
        '
        'txtLineMusi
        '
        Me.txtLineMusi.Location = New System.Drawing.Point(110, 68)
        Me.txtLineMusi.Name = "txtLineMusi"
        Me.txtLineMusi.Size = New System.Drawing.Size(88, 19)
        Me.txtLineMusi.TabIndex = 3
        Me.txtLineMusi.Text = "@pcm"
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.txt改項)
        Me.GroupBox1.Controls.Add(Me.txt改項check)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.txtMusi)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.txtLineMusi)
        Me.GroupBox1.Controls.Add(Me.TextHmoji)
        Me.GroupBox1.Controls.Add(Me.txt改行)
        Me.GroupBox1.Controls.Add(Me.TextWmoji)
        Me.GroupBox1.Location = New System.Drawing.Point(644, 13)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(214, 116)
        Me.GroupBox1.TabIndex = 9
        Me.GroupBox1.TabStop = False
        '
        'btnOutFile
        '
        Me.btnOutFile.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOutFile.Location = New System.Drawing.Point(745, 536)
        Me.btnOutFile.Name = "btnOutFile"
        Me.btnOutFile.Size = New System.Drawing.Size(75, 23)
        Me.btnOutFile.TabIndex = 8
        Me.btnOutFile.Text = "ファイル出力"
        Me.btnOutFile.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button3.Location = New System.Drawing.Point(725, 171)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(117, 23)
        Me.Button3.TabIndex = 10
        Me.Button3.Text = "表示（遅くなります）"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(642, 132)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(29, 12)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "      "
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar1.Location = New System.Drawing.Point(725, 142)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(117, 23)
        Me.ProgressBar1.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(642, 153)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(33, 12)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "       "
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(863, 571)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.btnOutFile)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TextBox1)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents txt改項 As System.Windows.Forms.TextBox
    Friend WithEvents txt改行 As System.Windows.Forms.TextBox
    Friend WithEvents TextWmoji As System.Windows.Forms.TextBox
    Friend WithEvents TextHmoji As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents txt改項check As System.Windows.Forms.TextBox
    Friend WithEvents txtMusi As System.Windows.Forms.TextBox
    Friend WithEvents txtLineMusi As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnOutFile As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Private WithEvents Label4 As System.Windows.Forms.Label

End Class
