' Keeps a list of favorite folders. The form reads a tab-separated UTF-8 file into a two-column
' ListView of path and added time. Entries are added, edited or removed through folder dialogs,
' and the list is written back only when Save is pressed. Every change sets dirty, which Save
' clears and FormClosing checks before discarding. Column widths and the last folder chosen in a
' dialog are kept in the ini file, and column clicks swap the sorter using per-column toggle
' state.
Option Explicit On
Option Infer On
Option Strict On
Imports System.Text
Imports FastFind
Imports FastFind.ExtractIcon
Public Class F020_FaboriteManager
    Private fw1 As New FileWatcher1()
    Private imageList1 As New ImageList()
    ''' <summary>
    ''' Set by every add, edit and remove. Save clears it so that closing does not prompt.
    ''' </summary>
    Public dirty As Boolean = False
    ''' <summary>
    ''' Holds the toggle state for each column for ColumnClick. A value of 0 means the next click
    ''' passes True to the comparer, and 1 means it passes False. The five slots cover both columns.
    ''' </summary>
    Private column_no(4) As Integer
    ''' <summary>
    ''' Records the column sorted last. It stays -1 until loadFaborite sorts by path, so that a
    ''' click on any other column resets that column's toggle.
    ''' </summary>
    Private old_column_no As Integer = -1
    Private Sub F020_FaboriteManager_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Icon = Icon.ExtractAssociatedIcon(System.Diagnostics.Process.GetCurrentProcess.MainModule.FileName)
        Text = "お気に入りの管理"
        MinimizeBox = False
        ' The design size becomes the minimum, so the form can grow but cannot shrink below it.
        MinimumSize = Size
        SetStyle(ControlStyles.DoubleBuffer, True)
        SetStyle(ControlStyles.UserPaint, True)
        SetStyle(ControlStyles.AllPaintingInWmPaint, True)
        Me.AcceptButton = btSave
        Me.CancelButton = btCancel

        Dim ext As ExtractIconExHelper = New ExtractIconExHelper("%SystemRoot%\System32\shell32.dll", 3)
        ' This single shell32 icon is image index 0, which every row uses.
        imageList1.Images.Add(ext.LargeIcon.ToBitmap)

        With ListView1
            .View = View.Details
            .Columns.Add("パス", 300, HorizontalAlignment.Left)
            .Columns.Add("追加日", 250, HorizontalAlignment.Left)
            .FullRowSelect = True
            .GridLines = True
            .MultiSelect = False
            .SmallImageList = imageList1
            .LargeImageList = imageList1
        End With

        ' The columns must exist before iniLoad sizes them. setEnabled then starts with Edit and
        ' Remove off, because nothing is selected yet.
        iniLoad()
        loadFaborite()
        setEnabled()
        fw1.startWatcher(Me)
    End Sub
    Private Sub F020_FaboriteManager_FormClosing(sender As Object, e As FormClosingEventArgs) Handles MyBase.FormClosing
        ' Widths are saved before the dirty prompt, so they persist even if the user cancels the
        ' close.
        iniSave()
        If dirty Then
            ' Cancel keeps the form open with its unsaved edits. OK closes it and discards them.
            If MsgBox("設定を保存せずに終了します。", MsgBoxStyle.Information Or MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                e.Cancel = True
            End If
        End If
    End Sub
    Private Sub iniLoad()
        Dim i As Integer = 0
        For Each ch As ColumnHeader In ListView1.Columns
            Dim w As Integer
            Select Case i
                Case 0
                    ' These are the defaults used when the ini has no entry for a column. Only
                    ' indexes 0 and 1 exist here.
                    w = 350
                Case 1
                    w = 183
            End Select
            ' Each key is the column index as text, for example "0" for the path column.
            ch.Width = CInt(IniFile.getIniData(IniFile.getIniPath(), "ListView2", i.ToString(), w.ToString()))
            i += 1
        Next
    End Sub
    Private Sub iniSave()
        Dim i As Integer = 0
        For Each ch As ColumnHeader In ListView1.Columns
            IniFile.setIniData(IniFile.getIniPath(), "Listview2", i.ToString(), ch.Width.ToString())
            i += 1
        Next
    End Sub
    Public Sub loadFaborite()
        Dim cvsPath As String = Common1.getFavoritePath()
        Dim encode As Encoding = Encoding.UTF8
        Dim favList As New List(Of Favorite)

        ListView1.Items.Clear()

        ' With no file, the list stays empty and unsorted, and old_column_no stays -1.
        If IO.File.Exists(cvsPath) Then
            Dim lines() As String = IO.File.ReadAllLines(cvsPath, encode)
            Dim listViewItem As ListViewItem
            For Each line As String In lines
                ' Each line is a path, a tab and the added time, which is the layout btSave
                ' writes.
                Dim col() As String = line.Split(ControlChars.Tab)
                listViewItem = New ListViewItem(col(0), 0)
                listViewItem.SubItems.Add(col(1))
                ListView1.Items.Add(listViewItem)
            Next
            ' This is the initial sort on the path column. Storing column 0 with state 1 makes the
            ' next click on the path header pass False instead of True.
            ListView1.ListViewItemSorter = New ListViewItemComparer(0, True)
            ListView1.Sort()
            old_column_no = 0
            column_no(0) = 1
        End If
    End Sub
    Private Sub btSave_Click(sender As Object, e As EventArgs) Handles btSave.Click
        Dim filePath As String = Common1.getFavoritePath()
        Dim encoding As Encoding = Encoding.UTF8
        Using writer As New IO.StreamWriter(filePath, False, encoding)

            ' Rows are written in their current display order, so a column sort also changes the
            ' order in the file.
            For Each listViewItem As ListViewItem In ListView1.Items
                ' 行内の各アイテムをタブ区切りで連結
                Dim row As String = String.Join(ControlChars.Tab, New String() {listViewItem.Text, listViewItem.SubItems(1).Text})

                ' ファイルに行を書き込む
                writer.WriteLine(row)
            Next

        End Using
        ' Cleared before Close so that FormClosing does not ask about discarding.
        dirty = False
        Me.Close()
    End Sub

    Private Sub ListView1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView1.SelectedIndexChanged
        setEnabled()
    End Sub
    Private Sub setEnabled()
        If ListView1.SelectedItems.Count > 0 Then
            btEdit.Enabled = True
            btRemove.Enabled = True
        Else
            btEdit.Enabled = False
            btRemove.Enabled = False
        End If
    End Sub
    Private Sub btRemove_Click(sender As Object, e As EventArgs) Handles btRemove.Click
        If ListView1.SelectedItems.Count > 0 Then
            ' MultiSelect is off, so the first selected item is the only one.
            ListView1.SelectedItems.Item(0).Remove()
            dirty = True
        End If
    End Sub

    Private Sub btAdd_Click(sender As Object, e As EventArgs) Handles btAdd.Click
        ' The dialog starts at the last folder picked in Add or Edit, or at the desktop when the
        ' ini has no entry.
        Dim currentDirectory As String = IniFile.getIniData(IniFile.getIniPath, "F020", "CullentDirectory", System.Environment.GetFolderPath(System.Environment.SpecialFolder.DesktopDirectory))
        Using fbd As New FolderBrowserDialog()
            fbd.RootFolder = Environment.SpecialFolder.Desktop
            fbd.SelectedPath = Common1.getValidlDir(currentDirectory, "").TrimEnd("\"c) & "\"

            ' After each duplicate the dialog reopens at the rejected folder. Cancel ends the loop
            ' with nothing added.
            While fbd.ShowDialog(Me) = DialogResult.OK
                Dim selectedFolder = fbd.SelectedPath
                If doubleCheck(selectedFolder) Then
                    Call MsgBox("このパスは既に登録されています。", MsgBoxStyle.Critical)
                    fbd.SelectedPath = Common1.getValidlDir(selectedFolder, "").TrimEnd("\"c) & "\"
                Else
                    ' The path is stored without a trailing backslash, matching the trimmed
                    ' comparison in doubleCheck.
                    Dim listViewItem As New ListViewItem(selectedFolder.TrimEnd("\"c), 0)
                    listViewItem.SubItems.Add(Date.Now.ToString("yyyy/MM/dd HH:mm:ss"))
                    ListView1.Items.Add(listViewItem)
                    IniFile.setIniData(IniFile.getIniPath, "F020", "CullentDirectory", selectedFolder)
                    dirty = True
                    Exit While
                End If
            End While
        End Using
    End Sub
    Private Sub btEdit_Click(sender As Object, e As EventArgs) Handles btEdit.Click
        If ListView1.SelectedItems.Count = 0 Then Exit Sub

        Dim currentDirectory As String = ListView1.SelectedItems.Item(0).Text
        Using fbd As New FolderBrowserDialog()
            fbd.RootFolder = Environment.SpecialFolder.Desktop
            fbd.SelectedPath = Common1.getValidlDir(currentDirectory, "").TrimEnd("\"c) & "\"

            While fbd.ShowDialog(Me) = DialogResult.OK
                Dim selectedFolder = fbd.SelectedPath
                ' The selected row is itself in the list, so choosing its current folder again is
                ' reported as a duplicate.
                If doubleCheck(selectedFolder) Then
                    Call MsgBox("このパスは既に登録されています。", MsgBoxStyle.Critical)
                    fbd.SelectedPath = Common1.getValidlDir(selectedFolder, "").TrimEnd("\"c) & "\"
                Else
                    ' An edit replaces both the path and the time stamp.
                    ListView1.SelectedItems.Item(0).Text = selectedFolder.TrimEnd("\"c)
                    ListView1.SelectedItems.Item(0).SubItems(1).Text = Date.Now.ToString("yyyy/MM/dd HH:mm:ss")
                    IniFile.setIniData(IniFile.getIniPath, "F020", "CullentDirectory", selectedFolder)
                    dirty = True
                    Exit While
                End If
            End While
        End Using
    End Sub

    ''' <summary>
    ''' Returns True when any row's path equals the given path once trailing backslashes are
    ''' removed. The comparison is exact text, so paths that differ only in letter case count as
    ''' different.
    ''' </summary>
    Private Function doubleCheck(iPath1 As String) As Boolean
        For Each listViewItem As ListViewItem In ListView1.Items
            If listViewItem.Text = iPath1.TrimEnd("\"c) Then
                Return True
            End If
        Next

        Return False
    End Function

    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedItems.Count > 0 Then
            ' A double-click on a row edits it. A double-click on empty space, with nothing
            ' selected, adds a folder.
            btEdit.PerformClick()
        Else
            btAdd.PerformClick()
        End If
    End Sub

    Private Sub ListView1_ColumnClick(sender As Object, e As ColumnClickEventArgs) Handles ListView1.ColumnClick
        ' Switching to another column resets its toggle, so the first click on a newly chosen
        ' column always passes True.
        If e.Column <> old_column_no Then
            column_no(e.Column) = 0
        End If
        old_column_no = e.Column
        If column_no(e.Column) = 0 Then
            ' Assigning ListViewItemSorter re-sorts the list at once. For example, after load
            ' (column 0, state 1), a click on column 1 resets its state to 0, passes True and
            ' stores 1. A second click on column 1 then passes False and stores 0.
            ListView1.ListViewItemSorter = New ListViewItemComparer(e.Column, True)
            column_no(e.Column) = 1
        Else
            ListView1.ListViewItemSorter = New ListViewItemComparer(e.Column, False)
            column_no(e.Column) = 0
        End If
    End Sub
End Class
