Imports System.Text.RegularExpressions

' The main window's jobs (../shared/JOBS.md), through F010 as My.Application starts it.
Public Class F010Tests
    Inherits FormTest

    <Fact>
    Public Sub J1_startFillsTheWindowAndRestoresTheSavedState()
        ' The first opening starts without settings, favourites or history, so these assertions
        ' check the designer and start-up defaults.
        Dim tFresh As F010 = openF010()
        Assert.Equal({"ファイルとフォルダを検索", "ファイルを検索", "フォルダを検索"}, tFresh.txTarget.Items.Cast(Of String))
        Assert.Equal(0, tFresh.txTarget.SelectedIndex)
        Assert.True(tFresh.chMatchingMethod1.Checked)
        Assert.Equal({"パス", "ファイル名", "拡張子", "更新日"}, tFresh.ListView1.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
        tFresh.Close()

        'the key names that F010.iniSave writes
        Dim tDir As String = newDir()
        ' The assertions below show how each key is read back: Target=2 becomes SelectedIndex 2,
        ' options1=1 checks ChAllDirectories, and [Listview] keys 0 to 3 become column widths.
        File.WriteAllLines(getIniPath, {"[F010]", "Path1=" & tDir, "Keyword=*.vb", "Target=2", "options1=1", "[Listview]", "0=111", "1=222", "2=33", "3=144"})
        ' The file lists the newer favourite first, but assertion 473 expects "/old" first,
        ' because Favorite sorts by AddDate.
        File.WriteAllLines(getFavoritePath, {"/new" & vbTab & "2024/02/01 10:00:00", "/old" & vbTab & "2024/01/01 10:00:00"})
        ' Log 1 belongs to wildcard mode, which chMatchingMethod1 selects, so its lines fill both
        ' the keyword list and its autocomplete.
        File.WriteAllLines(getKeywordLogPath(1), {"*.vb", "*.txt"})
        Dim tForm As F010 = openF010()
        Assert.Equal(tDir, tForm.TxPath1.Text)
        Assert.Equal("*.vb", tForm.TxKeyword.Text)
        Assert.Equal({111, 222, 33, 144}, tForm.ListView1.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Width))
        Assert.Equal(2, tForm.txTarget.SelectedIndex)
        Assert.True(tForm.ChAllDirectories.Checked)
        Assert.True(tForm.chMatchingMethod1.Checked)
        Assert.Equal({"/old", "/new"}, tForm.TxPath1.Items.Cast(Of String))
        Assert.Equal({"*.vb", "*.txt"}, tForm.TxKeyword.Items.Cast(Of String))
        Assert.Contains("*.txt", tForm.TxKeyword.AutoCompleteCustomSource.Cast(Of String))
    End Sub

    <Fact>
    Public Sub J2_searchMatchesNamesByModeTargetAndSubfolders()
        Dim tDir As String = newDir("a.txt", "b.log", "sub/c.txt", "sub/deep/")
        Dim tForm As F010 = openF010()
        tForm.TxPath1.Text = tDir
        tForm.TxKeyword.Text = "*.txt"
        search(tForm)
        ' Without recursion only the root is searched, and "*.txt" rejects "b.log" and the folder
        ' "sub".
        Assert.Equal({"a.txt"}, listed(tForm))
        Assert.Equal("0個のフォルダがヒット、1個のファイルがヒット", tForm.Label1.Text)
        Assert.Equal({"Folder (0)", "File (1)"}, tForm.ListView1.Groups.Cast(Of ListViewGroup).Select(Function(g) g.Header))
        ' File icons are appended after the fixed images, so their index is at least
        ' DEFAULT_IMAGE_COUNT; the folder check below expects image 0.
        Assert.True(tForm.ListView1.Items(0).ImageIndex >= DEFAULT_IMAGE_COUNT)

        tForm.ChAllDirectories.Checked = True
        search(tForm)
        ' Recursion adds "sub/c.txt" to the results.
        Assert.Equal({"a.txt", "c.txt"}, listed(tForm))

        'an empty wildcard keyword matches every name; files only, without groups
        tForm.TxKeyword.Text = ""
        tForm.txTarget.SelectedIndex = 1
        search(tForm)
        ' An empty wildcard keyword becomes the pattern "*".
        Assert.Equal({"a.txt", "b.log", "c.txt"}, listed(tForm))
        Assert.Equal("3個のファイルがヒット", tForm.Label1.Text)
        ' Groups appear only when both folders and files are searched.
        Assert.Empty(tForm.ListView1.Groups)

        tForm.txTarget.SelectedIndex = 2
        search(tForm)
        ' Recursion is still on, so "deep" inside "sub" is found as well.
        Assert.Equal({"sub", "deep"}, listed(tForm))
        Assert.Equal("2個のフォルダがヒット", tForm.Label1.Text)
        Assert.Equal(0, tForm.ListView1.Items(0).ImageIndex)

        tForm.chMatchingMethod2.Checked = True
        tForm.TxKeyword.Text = "^[ab]\."
        tForm.txTarget.SelectedIndex = 0
        search(tForm)
        ' The regex is applied to names only; "c.txt", "sub" and "deep" fail "^[ab]\.".
        Assert.Equal({"a.txt", "b.log"}, listed(tForm))
        ' The first column must already be in current-culture order.
        Assert.Equal(listed(tForm, 0).OrderBy(Function(t) t, StringComparer.CurrentCulture), listed(tForm, 0))
    End Sub

    <Fact>
    Public Sub J2_searchRefusesAMissingPathAndABadRegex()
        Dim tForm As F010 = openF010()
        tForm.TxPath1.Text = newDir() & "/gone"
        search(tForm)
        tForm.TxPath1.Text = newDir()
        tForm.chMatchingMethod2.Checked = True
        ' An unbalanced parenthesis makes the Regex constructor throw, and the error is reported
        ' instead of a search.
        tForm.TxKeyword.Text = "(a"
        search(tForm)
        ' Both searches report through message boxes; the test waits until two messages have been
        ' recorded.
        pump(Function() messages.Count = 2, 5)
        Assert.Equal("パスに指定したフォルダが存在しません。", messages(0))
        Assert.StartsWith("正規表現の指定に誤りがあります。", messages(1))
    End Sub

    <Fact>
    Public Sub J2_rulesSkipLinkedFoldersAndKeepGoingPastUnreadableOnes()
        Dim tOutside As String = newDir("linked.txt")
        Dim tDir As String = newDir("a.txt", "open/b.txt", "locked/c.txt")
        ' The symbolic link is a reparse point, so "linked.txt" behind it must never appear.
        Process.Start("ln", "-s " & tOutside & " " & tDir & "/link").WaitForExit()
        Dim tForm As F010 = openF010()
        tForm.TxPath1.Text = tDir
        tForm.ChAllDirectories.Checked = True
        search(tForm)
        ' Only the ".txt" names are compared here, in the order the search returned them.
        Assert.Equal({"a.txt", "c.txt", "b.txt"}, listed(tForm).Where(Function(t) t.EndsWith(".txt")))
        Assert.DoesNotContain("link", listed(tForm))

        'root reads every folder: the unreadable one is searched by a copy of the program run as nobody
        Dim tHome As String = newDir()
        ' The copy runs with HOME set to tHome, so the Documents-based INI path resolves there.
        ' Target=1 and options1=1 request a recursive search for files only.
        File.WriteAllLines(tHome & "/LorroTo.ini", {"[F010]", "Path1=" & tDir, "Keyword=*.txt", "Target=1", "options1=1"})
        Process.Start("chmod", "-R 777 " & tHome).WaitForExit()
        ' With permissions set to 000, "locked" cannot be read by the unprivileged copy, so its
        ' search yields a.txt and b.txt, which is two files.
        Process.Start("chmod", "000 " & tDir & "/locked").WaitForExit()
        Try
            Using tCopy As Process = startCopy("setpriv --reuid=65534 --regid=65534 --clear-groups env HOME=" & tHome)
                Assert.NotNull(waitWindow("2個のファイルがヒット", 60))
                tCopy.Kill()
                tCopy.WaitForExit()
            End Using
        Finally
            ' The finally block restores the permissions even when an assertion fails.
            Process.Start("chmod", "755 " & tDir & "/locked").WaitForExit()
        End Try
    End Sub

    <Fact>
    Public Sub J3_aSearchOverMoreThan30000ItemsRestartsAndSearchesAgain()
        Dim tDir As String = newDir()
        ' seq 0 30000 creates 30001 files.
        Process.Start("/bin/sh", "-c 'seq 0 30000 | (cd " & tDir & " && xargs touch)'").WaitForExit()
        File.WriteAllLines(getIniPath, {"[F010]", "Path1=" & tDir, "Keyword=", "Target=1", "options1=0"})
        Dim tCopies As New List(Of Process)
        Try
            'a copy started as the restart starts one searches at once
            Using tFirst As Process = startCopy()
                ' The count is shown with a thousands separator.
                Assert.NotNull(waitWindow("30,001個のファイルがヒット", 120))
                ' The click on the window is what the test expects to end the first copy and start
                ' a new one.
                xdotool("mousemove --window " & waitWindow("検索", 5) & " 10 10 click 1")
                Assert.True(tFirst.WaitForExit(60000))
            End Using
            Assert.NotNull(waitWindow("30,001個のファイルがヒット", 120))
            tCopies.AddRange(Process.GetProcesses.Where(Function(p) commandLine(p).Contains("<>restart<>")))
            ' Exactly one process carries "<>restart<>" on its command line, and assertion 571
            ' shows it searched again.
            Assert.Single(tCopies)
            ' A non-empty Left shows that the window position was saved before the restart.
            Assert.NotEqual("", getIniData(getIniPath, "F010", "Left", ""))
        Finally
            ' Processes are killed in finally, so a failing assertion leaves none running.
            tCopies.ForEach(Sub(p) p.Kill())
            tCopies.ForEach(Sub(p) p.WaitForExit())
        End Try
    End Sub

    <Fact>
    Public Sub J4_aColumnClickSortsAndASecondClickTurnsTheOrder()
        Dim tDir As String = newDir("x/b.txt", "y/a.txt")
        Dim tForm As F010 = openF010()
        tForm.TxPath1.Text = tDir
        tForm.ChAllDirectories.Checked = True
        tForm.txTarget.SelectedIndex = 1
        search(tForm)
        ' With no sort applied yet, the order follows the folders x and y.
        Assert.Equal({"b.txt", "a.txt"}, listed(tForm))
        ' Column 1 is the file name; the first click sorts ascending and the second reverses the
        ' order through ListViewItemComparer.
        raise(tForm, "ListView1_ColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal({"a.txt", "b.txt"}, listed(tForm))
        raise(tForm, "ListView1_ColumnClick", New ColumnClickEventArgs(1))
        Assert.Equal({"b.txt", "a.txt"}, listed(tForm))
    End Sub

    <Fact>
    Public Sub J5_browseOpensAtTheNearestExistingFolder()
        Dim tDir As String = newDir()
        Dim tForm As F010 = openF010()
        ' getValidlDir walks up from ".../gone/deeper" to tDir, where the dialog opens.
        tForm.TxPath1.Text = tDir & "/gone/deeper"
        dialogSteps.Enqueue(Function(f) pressButton(f, "OK"))
        tForm.BtODD.PerformClick()
        ' A trailing "\" is ignored in the comparison.
        Assert.Equal(tDir, tForm.TxPath1.Text.TrimEnd("\"c))
    End Sub

    <Fact>
    Public Sub J6_theStarAddsAndRemovesTheTypedFolder()
        Dim tDir As String = newDir()
        Dim tForm As F010 = openF010()
        tForm.TxPath1.Text = tDir
        ' The star shows whether the typed folder is a favourite and switches as TxPath1 changes.
        Assert.Equal("☆", tForm.btFavoriteAdd.Text)
        tForm.btFavoriteAdd.PerformClick()
        Assert.Equal("★", tForm.btFavoriteAdd.Text)
        Assert.Equal({tDir}, tForm.TxPath1.Items.Cast(Of String))
        ' A line in the favourites file is the path, a tab, then the date.
        Assert.StartsWith(tDir & vbTab, File.ReadAllLines(getFavoritePath).Single)

        tForm.TxPath1.Text = "/"
        Assert.Equal("☆", tForm.btFavoriteAdd.Text)
        tForm.TxPath1.Text = tDir
        Assert.Equal("★", tForm.btFavoriteAdd.Text)
        tForm.btFavoriteAdd.PerformClick()
        Assert.Equal("☆", tForm.btFavoriteAdd.Text)
        Assert.Empty(File.ReadAllLines(getFavoritePath))

        tForm.TxPath1.Text = tDir & "/gone"
        tForm.btFavoriteAdd.PerformClick()
        ' A folder that does not exist is refused, and the file stays empty.
        Assert.Equal({"パスに指定したフォルダが存在しません。"}, messages)
        Assert.Empty(File.ReadAllLines(getFavoritePath))
    End Sub

    <Fact>
    Public Sub J8_theKeywordHistoryIsKeptPerMatchingMode()
        File.WriteAllLines(getKeywordLogPath(1), Enumerable.Range(1, 12).Select(Function(n) "k" & n))
        Dim tForm As F010 = openF010()
        ' The log holds 12 keywords, but only 10 are offered.
        Assert.Equal(10, tForm.TxKeyword.Items.Count)
        tForm.TxPath1.Text = newDir()
        For Each tKeyword As String In {"*.txt", "k3"}
            tForm.TxKeyword.Text = tKeyword
            search(tForm)
        Next
        ' A searched keyword moves to the front without being duplicated, which is why "k3" leads
        ' and "*.txt" follows.
        Assert.Equal({"k3", "*.txt", "k1", "k2", "k4"}, tForm.TxKeyword.Items.Cast(Of String).Take(5))

        'regex mode starts its own history; the wildcard one is written to its log
        tForm.chMatchingMethod2.Checked = True
        Assert.Empty(tForm.TxKeyword.Items)
        tForm.TxKeyword.Text = "^a"
        search(tForm)
        Assert.Equal({"^a"}, tForm.TxKeyword.Items.Cast(Of String))
        tForm.chMatchingMethod1.Checked = True
        ' Switching back to wildcard mode writes the regex history to log 2.
        Assert.Equal({"^a"}, File.ReadAllLines(getKeywordLogPath(2)))
        Assert.Equal("k3", tForm.TxKeyword.Items(0))
        tForm.Close()
        ' On close, log 1 keeps all 12 earlier keywords plus "*.txt", more than the 10 shown.
        Assert.Equal(13, File.ReadAllLines(getKeywordLogPath(1)).Distinct.Count)
    End Sub

    <Fact>
    Public Sub J8_theHistoryIsClearedOnlyAfterConfirmation()
        File.WriteAllLines(getKeywordLogPath(1), {"k1"})
        Dim tForm As F010 = openF010()
        msgBoxAnswer = DialogResult.Cancel
        tForm.ToolStripMenuKeywordClear.PerformClick()
        Assert.Equal(1, tForm.TxKeyword.Items.Count)
        msgBoxAnswer = DialogResult.OK
        tForm.ToolStripMenuKeywordClear.PerformClick()
        Assert.Empty(tForm.TxKeyword.Items)
        tForm.Close()
        ' Clearing after confirmation ends with no wildcard log file at all.
        Assert.False(File.Exists(getKeywordLogPath(1)))
    End Sub

    <Fact>
    Public Sub J9_theResultMenuOpensExplorerAndCopiesThePath()
        Dim tDir As String = newDir("f.txt", "sub/")
        Dim tCalls As String = recordExplorer()
        Dim tForm As F010 = openF010()
        tForm.TxPath1.Text = tDir
        search(tForm)
        For Each tItem As ListViewItem In tForm.ListView1.Items
            tItem.Selected = True
            tForm.OpenToolStripMenuItem.PerformClick()
            calls(tCalls, tItem.Index + 1)
        Next
        ' A file is opened in Explorer with "/select," before its path, and a folder with its path
        ' alone.
        Assert.Equal({"/select," & tDir & "/f.txt", tDir & "/sub"}, calls(tCalls, 2))
        tForm.ListView1.Items(0).Selected = True
        tForm.CopyAsPathToolStripMenuItem.PerformClick()
        ' The copied path is wrapped in double quotes.
        Assert.Equal("""" & tDir & "/f.txt""", Clipboard.GetText)
    End Sub

    <Fact>
    Public Sub J10_aDoubleClickOpensAResultAndOneThatIsGoneGetsAMessage()
        Dim tDir As String = newDir("f.txt")
        Dim tCalls As String = recordExplorer()
        Dim tForm As F010 = openF010()
        tForm.TxPath1.Text = tDir
        search(tForm)
        tForm.ListView1.Items(0).Selected = True
        raise(tForm, "ListView1_MouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        Assert.Equal({"/select," & tDir & "/f.txt"}, calls(tCalls, 1))
        File.Delete(tDir & "/f.txt")
        raise(tForm, "ListView1_MouseDoubleClick", New MouseEventArgs(MouseButtons.Left, 2, 0, 0, 0))
        ' A deleted result raises a two-line message instead of opening Explorer.
        Assert.Equal({"対象のファイル(またはフォルダ)が存在しません。" & vbLf & "削除かリネームが行われているようです。"}, messages)
    End Sub

    <Fact>
    Public Sub J11_aDroppedFolderFileOrShortcutGivesThePath()
        Dim tDir As String = newDir("f.txt", "sub/")
        Dim tForm As F010 = openF010()
        For Each tDrop As String() In {({tDir & "/sub"}), ({tDir & "/f.txt"})}
            raise(tForm, "F010_DragDrop", New DragEventArgs(New DataObject(DataFormats.FileDrop, tDrop), 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy))
            ' GetDirectoryName of "sub/" gives the folder itself, while for "f.txt" it gives the
            ' parent; either way, TxPath1 shows a folder.
            Assert.True(pump(Function() tForm.TxPath1.Text = Path.GetDirectoryName(tDrop(0) & If(tDrop(0).EndsWith("sub"), "/", ""))))
        Next

        'a Shell Link: header (with item-ID list and LinkInfo), an item-ID list, LinkInfo with a local base path
        Dim tLink As New MemoryStream
        Dim tWriter As New BinaryWriter(tLink)
        Dim tTarget As Byte() = Text.Encoding.UTF8.GetBytes(tDir & "/sub")
        tWriter.Write(&H4C)
        tWriter.Write(New Guid("00021401-0000-0000-C000-000000000046").ToByteArray)
        tWriter.Write(1 Or 2)
        tWriter.Write(New Byte(&H4C - 24 - 1) {})
        tWriter.Write(New Byte() {6, 0, 4, 0, &HAB, &HCD, 0, 0})
        Dim tBase As Integer = &H1C + 17
        tWriter.Write(tBase + tTarget.Length + 2)
        For Each tValue As Integer In {&H1C, 1, &H1C, tBase, 0, tBase + tTarget.Length + 1, 17, 3, 0, 16}
            tWriter.Write(tValue)
        Next
        tWriter.Write(CByte(0))
        tWriter.Write(tTarget)
        tWriter.Write(New Byte() {0, 0})
        File.WriteAllBytes(tDir & "/sub.lnk", tLink.ToArray)
        ' GetSubstance reads TargetPath through the late-bound WScript.Shell object, so this
        ' assertion checks that the local base path is recovered from the bytes above.
        Assert.Equal(tDir & "/sub", GetSubstance(tDir & "/sub.lnk"))
    End Sub

    <Fact>
    Public Sub J12_helpLooksForReadmeBesideTheProgram()
        ' The README does exist beside the test assembly, yet the help menu uses
        ' Application.StartupPath, which reports none here.
        Assert.True(File.Exists(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "README.txt")))
        Dim tForm As F010 = openF010()
        'the test host's folder has none
        tForm.HelpToolStripMenuItem1.PerformClick()
        Assert.Equal({"ヘルプファイルがありません。"}, messages)
    End Sub

    <Fact>
    Public Sub J13_aboutShowsVersionPictureAndCopiesTheMailAddress()
        Using tForm As New F990_About
            tForm.Show()
            ' The version label must hold four dotted numbers.
            Assert.Matches("^Ver \d+\.\d+\.\d+\.\d+$", tForm.Label3.Text)
            Assert.NotNull(tForm.PictureBox1.Image)
            tForm.btCopyAsClipboard.PerformClick()
            Assert.Equal("contact@example.com", Clipboard.GetText)
        End Using
    End Sub

    <Fact>
    Public Sub J14_closingSavesWhatTheNextStartRestores()
        Dim tDir As String = newDir()
        Dim tForm As F010 = openF010()
        tForm.TxPath1.Text = tDir
        tForm.TxKeyword.Text = "^x"
        tForm.ListView1.Columns(2).Width = 55
        tForm.txTarget.SelectedIndex = 1
        tForm.ChAllDirectories.Checked = True
        tForm.chMatchingMethod2.Checked = True
        tForm.Bounds = New Rectangle(40, 50, 900, 620)
        ' Closing stores the text fields, settings, column widths and bounds that the second
        ' opening must restore.
        tForm.Close()

        tForm = openF010()
        Assert.Equal(tDir, tForm.TxPath1.Text)
        Assert.Equal("^x", tForm.TxKeyword.Text)
        Assert.Equal(55, tForm.ListView1.Columns(2).Width)
        Assert.Equal(1, tForm.txTarget.SelectedIndex)
        Assert.True(tForm.ChAllDirectories.Checked)
        Assert.True(tForm.chMatchingMethod2.Checked)
        ' Bounds come back through WinPos, and the stored Left also sets manual placement.
        Assert.Equal(New Rectangle(40, 50, 900, 620), tForm.Bounds)
    End Sub

    <Fact>
    Public Sub J15_favouritesWrittenElsewhereShowInTheMainWindow()
        Dim tForm As F010 = openF010()
        File.WriteAllLines(getFavoritePath, {"/other" & vbTab & "2024/01/01 10:00:00"})
        ' The file is changed after the window opened; FileWatcher1 reloads the combo box on the
        ' form's thread, which the test waits for.
        Assert.True(pump(Function() tForm.TxPath1.Items.Contains("/other")))
    End Sub

End Class
