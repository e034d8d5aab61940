<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class F020_FaboriteManager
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

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Panel1 = New Panel()
        Panel3 = New Panel()
        ListView1 = New ListView()
        Panel4 = New Panel()
        btRemove = New Button()
        btEdit = New Button()
        btAdd = New Button()
        Panel2 = New Panel()
        btCancel = New Button()
        btSave = New Button()
        Panel1.SuspendLayout()
        Panel3.SuspendLayout()
        Panel4.SuspendLayout()
        Panel2.SuspendLayout()
        SuspendLayout()
        ' 
        ' Panel1
        ' 
        Panel1.Controls.Add(Panel3)
        Panel1.Controls.Add(Panel4)
        Panel1.Dock = DockStyle.Fill
        Panel1.Location = New Point(0, 0)
        Panel1.Margin = New Padding(3, 2, 3, 2)
        Panel1.Name = "Panel1"
        Panel1.Size = New Size(720, 273)
        Panel1.TabIndex = 0
        ' 
        ' Panel3
        ' 
        Panel3.Controls.Add(ListView1)
        Panel3.Dock = DockStyle.Fill
        Panel3.Location = New Point(0, 0)
        Panel3.Margin = New Padding(3, 2, 3, 2)
        Panel3.Name = "Panel3"
        Panel3.Size = New Size(589, 273)
        Panel3.TabIndex = 0
        ' 
        ' ListView1
        ' 
        ListView1.Dock = DockStyle.Fill
        ListView1.Location = New Point(0, 0)
        ListView1.Margin = New Padding(3, 2, 3, 2)
        ListView1.Name = "ListView1"
        ListView1.Size = New Size(589, 273)
        ListView1.TabIndex = 0
        ListView1.UseCompatibleStateImageBehavior = False
        ' 
        ' Panel4
        ' 
        Panel4.Controls.Add(btRemove)
        Panel4.Controls.Add(btEdit)
        Panel4.Controls.Add(btAdd)
        Panel4.Dock = DockStyle.Right
        Panel4.Location = New Point(589, 0)
        Panel4.Margin = New Padding(3, 2, 3, 2)
        Panel4.Name = "Panel4"
        Panel4.Size = New Size(131, 273)
        Panel4.TabIndex = 1
        ' 
        ' btRemove
        ' 
        btRemove.Location = New Point(14, 91)
        btRemove.Margin = New Padding(3, 2, 3, 2)
        btRemove.Name = "btRemove"
        btRemove.Size = New Size(101, 37)
        btRemove.TabIndex = 2
        btRemove.Text = "削除"
        btRemove.UseVisualStyleBackColor = True
        ' 
        ' btEdit
        ' 
        btEdit.Location = New Point(14, 50)
        btEdit.Margin = New Padding(3, 2, 3, 2)
        btEdit.Name = "btEdit"
        btEdit.Size = New Size(101, 37)
        btEdit.TabIndex = 1
        btEdit.Text = "編集"
        btEdit.UseVisualStyleBackColor = True
        ' 
        ' btAdd
        ' 
        btAdd.Location = New Point(14, 9)
        btAdd.Margin = New Padding(3, 2, 3, 2)
        btAdd.Name = "btAdd"
        btAdd.Size = New Size(101, 37)
        btAdd.TabIndex = 0
        btAdd.Text = "追加"
        btAdd.UseVisualStyleBackColor = True
        ' 
        ' Panel2
        ' 
        Panel2.Controls.Add(btCancel)
        Panel2.Controls.Add(btSave)
        Panel2.Dock = DockStyle.Bottom
        Panel2.Location = New Point(0, 273)
        Panel2.Margin = New Padding(3, 2, 3, 2)
        Panel2.Name = "Panel2"
        Panel2.Size = New Size(720, 51)
        Panel2.TabIndex = 1
        ' 
        ' btCancel
        ' 
        btCancel.Location = New Point(589, 4)
        btCancel.Margin = New Padding(3, 2, 3, 2)
        btCancel.Name = "btCancel"
        btCancel.Size = New Size(119, 38)
        btCancel.TabIndex = 1
        btCancel.Text = "キャンセル"
        btCancel.UseVisualStyleBackColor = True
        ' 
        ' btSave
        ' 
        btSave.Location = New Point(482, 4)
        btSave.Margin = New Padding(3, 2, 3, 2)
        btSave.Name = "btSave"
        btSave.Size = New Size(101, 38)
        btSave.TabIndex = 0
        btSave.Text = "OK"
        btSave.UseVisualStyleBackColor = True
        ' 
        ' F020_FaboriteManager
        ' 
        AutoScaleDimensions = New SizeF(9F, 18F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(720, 324)
        Controls.Add(Panel1)
        Controls.Add(Panel2)
        Font = New Font("BIZ UDゴシック", 9F, FontStyle.Regular, GraphicsUnit.Point, CByte(128))
        Margin = New Padding(3, 2, 3, 2)
        Name = "F020_FaboriteManager"
        Text = "F020_FaboriteManager"
        Panel1.ResumeLayout(False)
        Panel3.ResumeLayout(False)
        Panel4.ResumeLayout(False)
        Panel2.ResumeLayout(False)
        ResumeLayout(False)
    End Sub

    Friend WithEvents Panel1 As Panel
    Friend WithEvents Panel2 As Panel
    Friend WithEvents btCancel As Button
    Friend WithEvents btSave As Button
    Friend WithEvents Panel3 As Panel
    Friend WithEvents ListView1 As ListView
    Friend WithEvents Panel4 As Panel
    Friend WithEvents btRemove As Button
    Friend WithEvents btEdit As Button
    Friend WithEvents btAdd As Button
End Class
