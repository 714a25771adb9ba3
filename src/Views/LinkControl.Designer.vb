Namespace Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LinkControl
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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
        Me.lblName = New System.Windows.Forms.Label()
        Me.nameText = New System.Windows.Forms.TextBox()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.titleText = New System.Windows.Forms.TextBox()
        Me.lblTarget = New System.Windows.Forms.Label()
        Me.linkText = New System.Windows.Forms.TextBox()
        Me.lblWorkPath = New System.Windows.Forms.Label()
        Me.workPathText = New System.Windows.Forms.TextBox()
        Me.lblIconPath = New System.Windows.Forms.Label()
        Me.iconPathText = New System.Windows.Forms.TextBox()
        Me.btnLink = New System.Windows.Forms.Button()
        Me.btnWorkPath = New System.Windows.Forms.Button()
        Me.btnIconPath = New System.Windows.Forms.Button()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.lblArg = New System.Windows.Forms.Label()
        Me.argumentText = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'lblName
        '
        Me.lblName.AutoSize = True
        Me.lblName.Location = New System.Drawing.Point(5, 6)
        Me.lblName.Name = "lblName"
        Me.lblName.Size = New System.Drawing.Size(80, 18)
        Me.lblName.TabIndex = 0
        Me.lblName.Text = "ボタン識別名"
        '
        'nameText
        '
        Me.nameText.Location = New System.Drawing.Point(8, 26)
        Me.nameText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.nameText.Name = "nameText"
        Me.nameText.Size = New System.Drawing.Size(157, 25)
        Me.nameText.TabIndex = 1
        '
        'lblTitle
        '
        Me.lblTitle.AutoSize = True
        Me.lblTitle.Location = New System.Drawing.Point(5, 53)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(92, 18)
        Me.lblTitle.TabIndex = 2
        Me.lblTitle.Text = "ボタンタイトル"
        '
        'titleText
        '
        Me.titleText.Location = New System.Drawing.Point(8, 73)
        Me.titleText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.titleText.Name = "titleText"
        Me.titleText.Size = New System.Drawing.Size(157, 25)
        Me.titleText.TabIndex = 3
        '
        'lblTarget
        '
        Me.lblTarget.AutoSize = True
        Me.lblTarget.Location = New System.Drawing.Point(5, 100)
        Me.lblTarget.Name = "lblTarget"
        Me.lblTarget.Size = New System.Drawing.Size(92, 18)
        Me.lblTarget.TabIndex = 4
        Me.lblTarget.Text = "リンク先のパス"
        '
        'linkText
        '
        Me.linkText.Location = New System.Drawing.Point(8, 120)
        Me.linkText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.linkText.Name = "linkText"
        Me.linkText.Size = New System.Drawing.Size(157, 25)
        Me.linkText.TabIndex = 5
        '
        'lblWorkPath
        '
        Me.lblWorkPath.AutoSize = True
        Me.lblWorkPath.Location = New System.Drawing.Point(5, 194)
        Me.lblWorkPath.Name = "lblWorkPath"
        Me.lblWorkPath.Size = New System.Drawing.Size(80, 18)
        Me.lblWorkPath.TabIndex = 6
        Me.lblWorkPath.Text = "作業フォルダ"
        '
        'workPathText
        '
        Me.workPathText.Location = New System.Drawing.Point(8, 214)
        Me.workPathText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.workPathText.Name = "workPathText"
        Me.workPathText.Size = New System.Drawing.Size(157, 25)
        Me.workPathText.TabIndex = 7
        '
        'lblIconPath
        '
        Me.lblIconPath.AutoSize = True
        Me.lblIconPath.Location = New System.Drawing.Point(5, 241)
        Me.lblIconPath.Name = "lblIconPath"
        Me.lblIconPath.Size = New System.Drawing.Size(80, 18)
        Me.lblIconPath.TabIndex = 8
        Me.lblIconPath.Text = "アイコンパス"
        '
        'iconPathText
        '
        Me.iconPathText.Location = New System.Drawing.Point(8, 261)
        Me.iconPathText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.iconPathText.Name = "iconPathText"
        Me.iconPathText.Size = New System.Drawing.Size(157, 25)
        Me.iconPathText.TabIndex = 9
        '
        'btnLink
        '
        Me.btnLink.Location = New System.Drawing.Point(165, 120)
        Me.btnLink.Name = "btnLink"
        Me.btnLink.Size = New System.Drawing.Size(26, 25)
        Me.btnLink.TabIndex = 10
        Me.btnLink.Text = "…"
        Me.btnLink.UseVisualStyleBackColor = True
        '
        'btnWorkPath
        '
        Me.btnWorkPath.Location = New System.Drawing.Point(165, 213)
        Me.btnWorkPath.Name = "btnWorkPath"
        Me.btnWorkPath.Size = New System.Drawing.Size(26, 25)
        Me.btnWorkPath.TabIndex = 11
        Me.btnWorkPath.Text = "…"
        Me.btnWorkPath.UseVisualStyleBackColor = True
        '
        'btnIconPath
        '
        Me.btnIconPath.Location = New System.Drawing.Point(165, 260)
        Me.btnIconPath.Name = "btnIconPath"
        Me.btnIconPath.Size = New System.Drawing.Size(26, 25)
        Me.btnIconPath.TabIndex = 12
        Me.btnIconPath.Text = "…"
        Me.btnIconPath.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'lblArg
        '
        Me.lblArg.AutoSize = True
        Me.lblArg.Location = New System.Drawing.Point(7, 147)
        Me.lblArg.Name = "lblArg"
        Me.lblArg.Size = New System.Drawing.Size(32, 18)
        Me.lblArg.TabIndex = 13
        Me.lblArg.Text = "引数"
        '
        'argumentText
        '
        Me.argumentText.Location = New System.Drawing.Point(8, 167)
        Me.argumentText.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.argumentText.Name = "argumentText"
        Me.argumentText.Size = New System.Drawing.Size(157, 25)
        Me.argumentText.TabIndex = 14
        '
        'LinkControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 18.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.argumentText)
        Me.Controls.Add(Me.lblArg)
        Me.Controls.Add(Me.btnIconPath)
        Me.Controls.Add(Me.btnWorkPath)
        Me.Controls.Add(Me.btnLink)
        Me.Controls.Add(Me.iconPathText)
        Me.Controls.Add(Me.lblIconPath)
        Me.Controls.Add(Me.workPathText)
        Me.Controls.Add(Me.lblWorkPath)
        Me.Controls.Add(Me.linkText)
        Me.Controls.Add(Me.lblTarget)
        Me.Controls.Add(Me.titleText)
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.nameText)
        Me.Controls.Add(Me.lblName)
        Me.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "LinkControl"
        Me.Size = New System.Drawing.Size(194, 311)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents lblName As System.Windows.Forms.Label
    Private WithEvents lblTitle As System.Windows.Forms.Label
    Private WithEvents lblTarget As System.Windows.Forms.Label
    Private WithEvents lblWorkPath As System.Windows.Forms.Label
    Private WithEvents lblIconPath As System.Windows.Forms.Label
    Private WithEvents nameText As System.Windows.Forms.TextBox
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Private WithEvents titleText As System.Windows.Forms.TextBox
    Private WithEvents linkText As System.Windows.Forms.TextBox
    Private WithEvents workPathText As System.Windows.Forms.TextBox
    Private WithEvents iconPathText As System.Windows.Forms.TextBox
    Private WithEvents btnLink As System.Windows.Forms.Button
    Private WithEvents btnWorkPath As System.Windows.Forms.Button
    Private WithEvents btnIconPath As System.Windows.Forms.Button
    Private WithEvents lblArg As System.Windows.Forms.Label
    Private WithEvents argumentText As System.Windows.Forms.TextBox

End Class
End Namespace
