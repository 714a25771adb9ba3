Namespace Views
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MakeForm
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
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.pageTitleText = New System.Windows.Forms.TextBox()
        Me.pageChoice = New System.Windows.Forms.ComboBox()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.rightLinkCon = New Launcher7.Views.LinkControl()
        Me.hSplitter = New System.Windows.Forms.Splitter()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.mainGrid = New Launcher7.Views.GridFrame()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.pageTitleText)
        Me.Panel1.Controls.Add(Me.pageChoice)
        Me.Panel1.Controls.Add(Me.btnCreate)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(416, 32)
        Me.Panel1.TabIndex = 1
        '
        'pageTitleText
        '
        Me.pageTitleText.Location = New System.Drawing.Point(69, 6)
        Me.pageTitleText.Name = "pageTitleText"
        Me.pageTitleText.Size = New System.Drawing.Size(251, 19)
        Me.pageTitleText.TabIndex = 2
        '
        'pageChoice
        '
        Me.pageChoice.FormattingEnabled = True
        Me.pageChoice.Items.AddRange(New Object() {"0", "1", "2", "3", "4", "5", "6", "7", "8", "9"})
        Me.pageChoice.Location = New System.Drawing.Point(3, 6)
        Me.pageChoice.Name = "pageChoice"
        Me.pageChoice.Size = New System.Drawing.Size(60, 20)
        Me.pageChoice.TabIndex = 1
        Me.pageChoice.Text = "0"
        '
        'btnCreate
        '
        Me.btnCreate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCreate.Location = New System.Drawing.Point(326, 4)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(87, 23)
        Me.btnCreate.TabIndex = 0
        Me.btnCreate.Text = "設定出力"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'Panel2
        '
        Me.Panel2.AutoScroll = True
        Me.Panel2.AutoScrollMinSize = New System.Drawing.Size(190, 280)
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel2.Controls.Add(Me.rightLinkCon)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Location = New System.Drawing.Point(213, 32)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(203, 309)
        Me.Panel2.TabIndex = 3
        '
        'rightLinkCon
        '
        Me.rightLinkCon.AutoScroll = True
        Me.rightLinkCon.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rightLinkCon.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.rightLinkCon.Location = New System.Drawing.Point(0, 0)
        Me.rightLinkCon.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.rightLinkCon.MinimumSize = New System.Drawing.Size(230, 310)
        Me.rightLinkCon.Name = "rightLinkCon"
        Me.rightLinkCon.Size = New System.Drawing.Size(230, 310)
        Me.rightLinkCon.TabIndex = 0
        '
        'hSplitter
        '
        Me.hSplitter.Dock = System.Windows.Forms.DockStyle.Right
        Me.hSplitter.Location = New System.Drawing.Point(210, 32)
        Me.hSplitter.Name = "hSplitter"
        Me.hSplitter.Size = New System.Drawing.Size(3, 309)
        Me.hSplitter.TabIndex = 4
        Me.hSplitter.TabStop = False
        '
        'Panel3
        '
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel3.Controls.Add(Me.mainGrid)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(0, 32)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(210, 309)
        Me.Panel3.TabIndex = 5
        '
        'mainGrid
        '
        Me.mainGrid.AllowDrop = True
        Me.mainGrid.Dock = System.Windows.Forms.DockStyle.Fill
        Me.mainGrid.Location = New System.Drawing.Point(0, 0)
        Me.mainGrid.Name = "mainGrid"
        Me.mainGrid.Size = New System.Drawing.Size(206, 305)
        Me.mainGrid.TabIndex = 2
        Me.mainGrid.Text = "GridFrame1"
        '
        'MakeForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(416, 341)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.hSplitter)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel1)
        Me.DoubleBuffered = True
        Me.Name = "MakeForm"
        Me.Text = "7Launcher"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Private WithEvents rightLinkCon As Launcher7.Views.LinkControl
    Private WithEvents mainGrid As Launcher7.Views.GridFrame
    Private WithEvents btnCreate As System.Windows.Forms.Button
    Private WithEvents pageTitleText As System.Windows.Forms.TextBox
    Private WithEvents pageChoice As System.Windows.Forms.ComboBox
    Private WithEvents hSplitter As System.Windows.Forms.Splitter

End Class
End Namespace
