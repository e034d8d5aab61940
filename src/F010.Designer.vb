<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class F010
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
        components = New ComponentModel.Container()
        ListView1 = New ListView()
        Panel1 = New Panel()
        TxKeyword = New ComboBox()
        TxPath1 = New ComboBox()
        btFavoriteAdd = New Button()
        gbMatchingMethod = New GroupBox()
        chMatchingMethod2 = New RadioButton()
        chMatchingMethod1 = New RadioButton()
        txTarget = New ComboBox()
        Label4 = New Label()
        Label3 = New Label()
        Label2 = New Label()
        ChAllDirectories = New CheckBox()
        BtODD = New Button()
        BtSearch = New Button()
        MenuStrip1 = New MenuStrip()
        FileToolStripMenuItem = New ToolStripMenuItem()
        ToolStripFaboriteManager = New ToolStripMenuItem()
        ToolStripMenuKeywordClear = New ToolStripMenuItem()
        ToolStripSeparator1 = New ToolStripSeparator()
        QuitToolStripMenuItem = New ToolStripMenuItem()
        HelpToolStripMenuItem = New ToolStripMenuItem()
        HelpToolStripMenuItem1 = New ToolStripMenuItem()
        AboutToolStripMenuItem = New ToolStripMenuItem()
        Panel2 = New Panel()
        Panel3 = New Panel()
        Panel5 = New Panel()
        Label1 = New Label()
        ContextMenuStrip1 = New ContextMenuStrip(components)
        OpenToolStripMenuItem = New ToolStripMenuItem()
        CopyAsPathToolStripMenuItem = New ToolStripMenuItem()
        RemoveToolStripMenuItem = New ToolStripMenuItem()
        Timer1 = New Timer(components)
        ToolTip1 = New ToolTip(components)
        Panel1.SuspendLayout()
        gbMatchingMethod.SuspendLayout()
        MenuStrip1.SuspendLayout()
        Panel2.SuspendLayout()
        Panel3.SuspendLayout()
        Panel5.SuspendLayout()
        ContextMenuStrip1.SuspendLayout()
        SuspendLayout()
        ' 
        ' ListView1
        ' 
        ListView1.Dock = DockStyle.Fill
        ListView1.Location = New Point(0, 0)
        ListView1.Margin = New Padding(3, 2, 3, 2)
        ListView1.Name = "ListView1"
        ListView1.Size = New Size(757, 192)
        ListView1.TabIndex = 0
        ListView1.UseCompatibleStateImageBehavior = False
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(TxKeyword)
        Panel1.Controls.Add(TxPath1)
        Panel1.Controls.Add(btFavoriteAdd)
        Panel1.Controls.Add(gbMatchingMethod)
        Panel1.Controls.Add(txTarget)
        Panel1.Controls.Add(Label4)
        Panel1.Controls.Add(Label3)
        Panel1.Controls.Add(Label2)
        Panel1.Controls.Add(ChAllDirectories)
        Panel1.Controls.Add(BtODD)
        Panel1.Controls.Add(BtSearch)
        Panel1.Controls.Add(MenuStrip1)
        Panel1.Dock = DockStyle.Top
        Panel1.Location = New Point(0, 0)
        Panel1.Margin = New Padding(3, 2, 3, 2)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(757, 218)
        Panel1.TabIndex = 2
        ' 
        ' TxKeyword
        ' 
        TxKeyword.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TxKeyword.FormattingEnabled = True
        TxKeyword.Location = New Point(124, 90)
        TxKeyword.Name = "TxKeyword"
        TxKeyword.Size = New Size(521, 26)
        TxKeyword.TabIndex = 3
        ' 
        ' TxPath1
        ' 
        TxPath1.Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
        TxPath1.FormattingEnabled = True
        TxPath1.Location = New Point(124, 49)
        TxPath1.Name = "TxPath1"
        TxPath1.Size = New Size(521, 26)
        TxPath1.TabIndex = 1
        ' 
        ' btFavoriteAdd
        ' 
        btFavoriteAdd.Location = New Point(78, 43)
        btFavoriteAdd.Name = "btFavoriteAdd"
        btFavoriteAdd.Size = New Size(41, 34)
        btFavoriteAdd.TabIndex = 0
        btFavoriteAdd.Text = "★"
        btFavoriteAdd.UseVisualStyleBackColor = True
        ' 
        ' gbMatchingMethod
        ' 
        gbMatchingMethod.Controls.Add(chMatchingMethod2)
        gbMatchingMethod.Controls.Add(chMatchingMethod1)
        gbMatchingMethod.Location = New Point(437, 122)
        gbMatchingMethod.Name = "gbMatchingMethod"
        gbMatchingMethod.Size = New Size(199, 82)
        gbMatchingMethod.TabIndex = 6
        gbMatchingMethod.TabStop = False
        gbMatchingMethod.Text = "マッチングモード"
        ' 
        ' chMatchingMethod2
        ' 
        chMatchingMethod2.AutoSize = True
        chMatchingMethod2.Location = New Point(17, 54)
        chMatchingMethod2.Name = "chMatchingMethod2"
        chMatchingMethod2.Size = New Size(105, 22)
        chMatchingMethod2.TabIndex = 1
        chMatchingMethod2.TabStop = True
        chMatchingMethod2.Text = "正規表現"
        chMatchingMethod2.UseVisualStyleBackColor = True
        ' 
        ' chMatchingMethod1
        ' 
        chMatchingMethod1.AutoSize = True
        chMatchingMethod1.Location = New Point(17, 21)
        chMatchingMethod1.Name = "chMatchingMethod1"
        chMatchingMethod1.Size = New Size(159, 22)
        chMatchingMethod1.TabIndex = 0
        chMatchingMethod1.TabStop = True
        chMatchingMethod1.Text = "ワイルドカード"
        chMatchingMethod1.UseVisualStyleBackColor = True
        ' 
        ' txTarget
        ' 
        txTarget.FormattingEnabled = True
        txTarget.Location = New Point(124, 166)
        txTarget.Name = "txTarget"
        txTarget.Size = New Size(271, 26)
        txTarget.TabIndex = 5
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(29, 169)
        Label4.Name = "Label4"
        Label4.Size = New Size(89, 18)
        Label4.TabIndex = 7
        Label4.Text = "検索対象:"
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(12, 93)
        Label3.Name = "Label3"
        Label3.Size = New Size(107, 18)
        Label3.TabIndex = 6
        Label3.Text = "キーワード:"
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(12, 51)
        Label2.Name = "Label2"
        Label2.Size = New Size(53, 18)
        Label2.TabIndex = 5
        Label2.Text = "パス:"
        ' 
        ' ChAllDirectories
        ' 
        ChAllDirectories.AutoSize = True
        ChAllDirectories.Location = New Point(29, 131)
        ChAllDirectories.Name = "ChAllDirectories"
        ChAllDirectories.Size = New Size(196, 22)
        ChAllDirectories.TabIndex = 4
        ChAllDirectories.Text = "サブフォルダも検索"
        ChAllDirectories.UseVisualStyleBackColor = True
        ' 
        ' BtODD
        ' 
        BtODD.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BtODD.Location = New Point(654, 43)
        BtODD.Name = "BtODD"
        BtODD.Size = New Size(91, 35)
        BtODD.TabIndex = 2
        BtODD.Text = "参照"
        BtODD.UseVisualStyleBackColor = True
        ' 
        ' BtSearch
        ' 
        BtSearch.Anchor = AnchorStyles.Top Or AnchorStyles.Right
        BtSearch.Location = New Point(654, 86)
        BtSearch.Margin = New Padding(3, 2, 3, 2)
        BtSearch.Name = "BtSearch"
        BtSearch.Size = New Size(91, 114)
        BtSearch.TabIndex = 7
        BtSearch.Text = "検索"
        BtSearch.UseVisualStyleBackColor = True
        ' 
        ' MenuStrip1
        ' 
        MenuStrip1.ImageScalingSize = New Size(24, 24)
        MenuStrip1.Items.AddRange(New ToolStripItem() {FileToolStripMenuItem, HelpToolStripMenuItem})
        MenuStrip1.Location = New Point(0, 0)
        MenuStrip1.Name = "MenuStrip1"
        MenuStrip1.Size = New Size(757, 33)
        MenuStrip1.TabIndex = 9
        MenuStrip1.Text = "MenuStrip1"
        ' 
        ' FileToolStripMenuItem
        ' 
        FileToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {ToolStripFaboriteManager, ToolStripMenuKeywordClear, ToolStripSeparator1, QuitToolStripMenuItem})
        FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        FileToolStripMenuItem.Size = New Size(79, 29)
        FileToolStripMenuItem.Text = "ファイル"
        ' 
        ' ToolStripFaboriteManager
        ' 
        ToolStripFaboriteManager.Name = "ToolStripFaboriteManager"
        ToolStripFaboriteManager.Size = New Size(266, 34)
        ToolStripFaboriteManager.Text = "お気に入りの管理"
        ' 
        ' ToolStripMenuKeywordClear
        ' 
        ToolStripMenuKeywordClear.Name = "ToolStripMenuKeywordClear"
        ToolStripMenuKeywordClear.Size = New Size(266, 34)
        ToolStripMenuKeywordClear.Text = "キーワードの歴をクリア"
        ' 
        ' ToolStripSeparator1
        ' 
        ToolStripSeparator1.Name = "ToolStripSeparator1"
        ToolStripSeparator1.Size = New Size(263, 6)
        ' 
        ' QuitToolStripMenuItem
        ' 
        QuitToolStripMenuItem.Name = "QuitToolStripMenuItem"
        QuitToolStripMenuItem.Size = New Size(266, 34)
        QuitToolStripMenuItem.Text = "終了"
        ' 
        ' HelpToolStripMenuItem
        ' 
        HelpToolStripMenuItem.DropDownItems.AddRange(New ToolStripItem() {HelpToolStripMenuItem1, AboutToolStripMenuItem})
        HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        HelpToolStripMenuItem.Size = New Size(72, 29)
        HelpToolStripMenuItem.Text = "ヘルプ"
        ' 
        ' HelpToolStripMenuItem1
        ' 
        HelpToolStripMenuItem1.Name = "HelpToolStripMenuItem1"
        HelpToolStripMenuItem1.Size = New Size(164, 34)
        HelpToolStripMenuItem1.Text = "ヘルプ"
        ' 
        ' AboutToolStripMenuItem
        ' 
        AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        AboutToolStripMenuItem.Size = New Size(164, 34)
        AboutToolStripMenuItem.Text = "About"
        ' 
        ' Panel2
        ' 
        Panel2.Controls.Add(ListView1)
        Panel2.Dock = DockStyle.Fill
        Panel2.Location = New Point(0, 218)
        Panel2.Margin = New Padding(3, 2, 3, 2)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(757, 192)
        Panel2.TabIndex = 0
        ' 
        ' Panel3
        ' 
        Panel3.Controls.Add(Panel5)
        Panel3.Dock = DockStyle.Bottom
        Panel3.Location = New Point(0, 410)
        Panel3.Margin = New Padding(3, 2, 3, 2)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(757, 47)
        Panel3.TabIndex = 1
        ' 
        ' Panel5
        ' 
        Panel5.Controls.Add(Label1)
        Panel5.Dock = DockStyle.Fill
        Panel5.Location = New Point(0, 0)
        Panel5.Name = "Panel5"
        Panel5.Size = New Size(757, 47)
        Panel5.TabIndex = 2
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(3, 12)
        Label1.Name = "Label1"
        Label1.Size = New Size(62, 18)
        Label1.TabIndex = 0
        Label1.Text = "Label1"
        ' 
        ' ContextMenuStrip1
        ' 
        ContextMenuStrip1.ImageScalingSize = New Size(24, 24)
        ContextMenuStrip1.Items.AddRange(New ToolStripItem() {OpenToolStripMenuItem, CopyAsPathToolStripMenuItem, RemoveToolStripMenuItem})
        ContextMenuStrip1.Name = "ContextMenuStrip1"
        ContextMenuStrip1.Size = New Size(244, 100)
        ' 
        ' OpenToolStripMenuItem
        ' 
        OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        OpenToolStripMenuItem.Size = New Size(243, 32)
        OpenToolStripMenuItem.Text = "エクスプローラで開く(&O)"
        ' 
        ' CopyAsPathToolStripMenuItem
        ' 
        CopyAsPathToolStripMenuItem.Name = "CopyAsPathToolStripMenuItem"
        CopyAsPathToolStripMenuItem.Size = New Size(243, 32)
        CopyAsPathToolStripMenuItem.Text = "パスのコピー"
        ' 
        ' RemoveToolStripMenuItem
        ' 
        RemoveToolStripMenuItem.Name = "RemoveToolStripMenuItem"
        RemoveToolStripMenuItem.Size = New Size(243, 32)
        RemoveToolStripMenuItem.Text = "削除(&D)"
        ' 
        ' F010
        ' 
        AutoScaleDimensions = New SizeF(9F, 18F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(757, 457)
        Controls.Add(Panel2)
        Controls.Add(Panel3)
        Controls.Add(Panel1)
        Font = New Font("BIZ UDゴシック", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        Margin = New Padding(3, 2, 3, 2)
        Name = "F010"
        Text = "Form1"
        Panel1.ResumeLayout(False)
        Panel1.PerformLayout()
        gbMatchingMethod.ResumeLayout(False)
        gbMatchingMethod.PerformLayout()
        MenuStrip1.ResumeLayout(False)
        MenuStrip1.PerformLayout()
        Panel2.ResumeLayout(False)
        Panel3.ResumeLayout(False)
        Panel5.ResumeLayout(False)
        Panel5.PerformLayout()
        ContextMenuStrip1.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents ListView1 As ListView
    Friend WithEvents Panel1 As Panel
    Friend WithEvents BtSearch As Button
    Friend WithEvents Panel2 As Panel
    Friend WithEvents Panel3 As Panel
    Friend WithEvents ContextMenuStrip1 As ContextMenuStrip
    Friend WithEvents BtODD As Button
    Friend WithEvents Panel5 As Panel
    Friend WithEvents Label1 As Label
    Friend WithEvents OpenToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents RemoveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Timer1 As Timer
    Friend WithEvents ChAllDirectories As CheckBox
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents txTarget As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents QuitToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem1 As ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents gbMatchingMethod As GroupBox
    Friend WithEvents chMatchingMethod2 As RadioButton
    Friend WithEvents chMatchingMethod1 As RadioButton
    Friend WithEvents CopyAsPathToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btFavoriteAdd As Button
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents TxPath1 As ComboBox
    Friend WithEvents ToolStripFaboriteManager As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As ToolStripSeparator
    Friend WithEvents TxKeyword As ComboBox
    Friend WithEvents ToolStripMenuKeywordClear As ToolStripMenuItem
End Class
