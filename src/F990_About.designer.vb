<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F990_About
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
        components = New ComponentModel.Container()
        PictureBox1 = New PictureBox()
        Label1 = New Label()
        Label2 = New Label()
        Panel1 = New Panel()
        Label10 = New Label()
        LinkLabel1 = New LinkLabel()
        Label9 = New Label()
        btCopyAsClipboard = New Button()
        Label8 = New Label()
        Label7 = New Label()
        Label6 = New Label()
        Label5 = New Label()
        Label3 = New Label()
        Label4 = New Label()
        Panel2 = New Panel()
        btOK = New Button()
        ContextMenuStrip1 = New ContextMenuStrip(components)
        CType(PictureBox1, ComponentModel.ISupportInitialize).BeginInit()
        Panel1.SuspendLayout()
        Panel2.SuspendLayout()
        SuspendLayout()
        ' 
        ' PictureBox1
        ' 
        PictureBox1.Location = New Point(15, 16)
        PictureBox1.Margin = New Padding(3, 2, 3, 2)
        PictureBox1.Name = "PictureBox1"
        PictureBox1.Size = New Size(184, 180)
        PictureBox1.TabIndex = 0
        PictureBox1.TabStop = False
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Font = New Font("BIZ UDゴシック", 14F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        Label1.Location = New Point(216, 25)
        Label1.Name = "Label1"
        Label1.Size = New Size(96, 28)
        Label1.TabIndex = 1
        Label1.Text = "山本式"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Font = New Font("BIZ UDゴシック", 22F, FontStyle.Bold, GraphicsUnit.Point, CByte(128))
        Label2.Location = New Point(216, 53)
        Label2.Name = "Label2"
        Label2.Size = New Size(327, 44)
        Label2.TabIndex = 2
        Label2.Text = "ファイル検索器"
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(Label10)
        Panel1.Controls.Add(LinkLabel1)
        Panel1.Controls.Add(Label9)
        Panel1.Controls.Add(btCopyAsClipboard)
        Panel1.Controls.Add(Label8)
        Panel1.Controls.Add(Label7)
        Panel1.Controls.Add(Label6)
        Panel1.Controls.Add(Label5)
        Panel1.Controls.Add(Label3)
        Panel1.Controls.Add(Label4)
        Panel1.Controls.Add(PictureBox1)
        Panel1.Controls.Add(Label2)
        Panel1.Controls.Add(Label1)
        Panel1.Dock = DockStyle.Fill
        Panel1.Location = New Point(0, 0)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(720, 329)
        Panel1.TabIndex = 3
        ' 
        ' Label10
        ' 
        Label10.AutoSize = True
        Label10.Location = New Point(233, 292)
        Label10.Name = "Label10"
        Label10.Size = New Size(26, 18)
        Label10.TabIndex = 10
        Label10.Text = "・"
        ' 
        ' LinkLabel1
        ' 
        LinkLabel1.AutoSize = True
        LinkLabel1.Location = New Point(254, 292)
        LinkLabel1.Name = "LinkLabel1"
        LinkLabel1.Size = New Size(98, 18)
        LinkLabel1.TabIndex = 9
        LinkLabel1.TabStop = True
        LinkLabel1.Text = "LinkLabel1"
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Font = New Font("BIZ UDゴシック", 11F, FontStyle.Bold, GraphicsUnit.Point, CByte(128))
        Label9.Location = New Point(216, 258)
        Label9.Name = "Label9"
        Label9.Size = New Size(120, 22)
        Label9.TabIndex = 5
        Label9.Text = "公開サイト"
        ' 
        ' btCopyAsClipboard
        ' 
        btCopyAsClipboard.Font = New Font("BIZ UDゴシック", 8F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        btCopyAsClipboard.Location = New Point(499, 220)
        btCopyAsClipboard.Name = "btCopyAsClipboard"
        btCopyAsClipboard.Size = New Size(209, 34)
        btCopyAsClipboard.TabIndex = 1
        btCopyAsClipboard.Text = "クリップボードにコピー"
        btCopyAsClipboard.UseVisualStyleBackColor = True
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(233, 228)
        Label8.Name = "Label8"
        Label8.Size = New Size(260, 18)
        Label8.TabIndex = 8
        Label8.Text = "contact@example.com"
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Font = New Font("BIZ UDゴシック", 11F, FontStyle.Bold)
        Label7.Location = New Point(216, 195)
        Label7.Name = "Label7"
        Label7.Size = New Size(54, 22)
        Label7.TabIndex = 7
        Label7.Text = "Mail"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(233, 164)
        Label6.Name = "Label6"
        Label6.Size = New Size(143, 18)
        Label6.TabIndex = 6
        Label6.Text = "山本（Yamamoto）"
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Font = New Font("BIZ UDゴシック", 11F, FontStyle.Bold)
        Label5.Location = New Point(216, 131)
        Label5.Name = "Label5"
        Label5.Size = New Size(54, 22)
        Label5.TabIndex = 5
        Label5.Text = "制作"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(549, 79)
        Label3.Name = "Label3"
        Label3.Size = New Size(62, 18)
        Label3.TabIndex = 0
        Label3.Text = "Label3"
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(233, 97)
        Label4.Name = "Label4"
        Label4.Size = New Size(62, 18)
        Label4.TabIndex = 1
        Label4.Text = "Label4"
        Label4.TextAlign = ContentAlignment.TopRight
        ' 
        ' Panel2
        ' 
        Panel2.Controls.Add(btOK)
        Panel2.Dock = DockStyle.Bottom
        Panel2.Location = New Point(0, 329)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(720, 48)
        Panel2.TabIndex = 4
        ' 
        ' btOK
        ' 
        btOK.Location = New Point(596, 6)
        btOK.Name = "btOK"
        btOK.Size = New Size(112, 34)
        btOK.TabIndex = 0
        btOK.Text = "OK"
        btOK.UseVisualStyleBackColor = True
        ' 
        ' ContextMenuStrip1
        ' 
        ContextMenuStrip1.ImageScalingSize = New Size(24, 24)
        ContextMenuStrip1.Name = "ContextMenuStrip1"
        ContextMenuStrip1.Size = New Size(61, 4)
        ' 
        ' F990_About
        ' 
        AutoScaleDimensions = New SizeF(9F, 18F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(720, 377)
        Controls.Add(Panel1)
        Controls.Add(Panel2)
        Font = New Font("BIZ UDゴシック", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        Margin = New Padding(3, 2, 3, 2)
        Name = "F990_About"
        Text = "F990_About"
        CType(PictureBox1, ComponentModel.ISupportInitialize).EndInit()
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        Panel2.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents btCopyAsClipboard As Button
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents btOK As Button
    Friend WithEvents Label9 As Label
    Friend WithEvents LinkLabel1 As LinkLabel
    Friend WithEvents Label10 As Label
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
End Class
