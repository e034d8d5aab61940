Imports System.Diagnostics
Imports System.Windows.Forms

Public Class F990_About
    ''' <summary>
    ''' The page address is shared by the link click and the link label's tooltip, so both always
    ''' show the same target.
    ''' </summary>
    Const myUrl As String = "https://www.vector.co.jp/soft/winnt/util/se527462.html"
    Private toolTip1 As ToolTip

    Public Sub New()
        InitializeComponent()
        InitializeToolTip()
    End Sub

    Private Sub F990_About_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Me.Text = "About"
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        ' The running executable's own icon becomes the dialog icon.
        Me.Icon = Icon.ExtractAssociatedIcon(Process.GetCurrentProcess.MainModule.FileName)
        Me.BackColor = ColorTranslator.FromHtml("#FCFEF1")

        Me.Label3.Text = "Ver " & My.Application.Info.Version.Major & "." &
                                My.Application.Info.Version.Minor & "." &
                                My.Application.Info.Version.Build & "." &
                                My.Application.Info.Version.Revision
        Me.Label4.Text = My.Application.Info.Copyright

        With Me.PictureBox1
            .SizeMode = PictureBoxSizeMode.Zoom
            Dim converter As New ImageConverter()
            ' ConvertFrom turns the resource value into an Image, and Zoom fits it to the box
            ' without changing its aspect ratio.
            .Image = CType(converter.ConvertFrom(My.Resources.OIG1), Image)
        End With

        Me.LinkLabel1.Text = "山本式ファイル検索器（Vector）"


        ' フォームの AcceptButton プロパティで、ユーザーが Enter キーを押したときに
        Me.AcceptButton = btOK

        'フォームの CancelButton プロパティで、ユーザーが Esc キーを押したときに 
        Me.CancelButton = btOK

    End Sub

    Private Sub btCopyAsClipboard_Click(sender As Object, e As EventArgs) Handles btCopyAsClipboard.Click
        ' Puts a fixed string on the clipboard, whatever the form shows.
        System.Windows.Forms.Clipboard.SetText("contact@example.com")
    End Sub

    Private Sub LinkLabel1_LinkClicked(sender As Object, e As LinkLabelLinkClickedEventArgs) Handles LinkLabel1.LinkClicked
        LinkLabel1.LinkVisited = True
        ' UseShellExecute must be True so the address goes to the shell's default handler;
        ' otherwise .NET would try to start it as an executable.
        Process.Start(New ProcessStartInfo() With {
            .FileName = myUrl,
            .UseShellExecute = True
        })
    End Sub

    Private Sub InitializeToolTip()
        ' ToolTipオブジェクトの生成と設定
        toolTip1 = New ToolTip()
        toolTip1.UseFading = True
        toolTip1.UseAnimation = True
        toolTip1.IsBalloon = True
        ' ShowAlways lets the balloon appear even when the form is inactive; the delays below are
        ' in milliseconds.
        toolTip1.ShowAlways = True

        ' ToolTipが表示され続ける時間
        toolTip1.AutoPopDelay = 5000

        ' マウスカーソルが重なってからToolTipが表示されるまでの時間
        toolTip1.InitialDelay = 500

        ' ToolTipが表示されてから次のToolTipが表示されるまでの時間
        toolTip1.ReshowDelay = 500

        ' ToolTipに表示する文字列をlinklabelに関連付け
        toolTip1.SetToolTip(LinkLabel1, myUrl)
    End Sub
End Class
