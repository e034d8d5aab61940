' The favourites manager (J7) and the watcher of the favourites file (J15), through F020.
Public Class F020Tests
    Inherits FormTest

    Private Shared Function favouriteLine(iPath As String, iDate As String) As String
        Return iPath & vbTab & iDate
    End Function

    <Fact>
    Public Sub J7_theManagerRemovesAndSavesAndTheMainWindowFollows()
        Dim tOld As String = newDir()
        Dim tNew As String = newDir()
        ' The file lists the newer favourite first.
        File.WriteAllLines(getFavoritePath, {favouriteLine(tNew, "2024/02/01 10:00:00"), favouriteLine(tOld, "2024/01/01 10:00:00")})
        Dim tForm As F010 = openF010()
        Dim tListed As New List(Of String)
        ' The queued step returns False for any form other than the manager; once the manager
        ' appears, it records the list, removes tOld and saves.
        dialogSteps.Enqueue(Function(f)
                                Dim tManager = TryCast(f, F020_FaboriteManager)
                                If tManager Is Nothing Then
                                    Return False
                                End If
                                tListed.AddRange(tManager.ListView1.Items.Cast(Of ListViewItem).Select(Function(t) t.Text & "|" & t.SubItems(1).Text))
                                tManager.ListView1.Items.Cast(Of ListViewItem).First(Function(t) t.Text = tOld).Selected = True
                                tManager.btRemove.PerformClick()
                                tManager.btSave.PerformClick()
                                Return True
                            End Function)
        tForm.ToolStripFaboriteManager.PerformClick()
        ' The manager shows each path with its date in the file's format; the comparison sorts
        ' both sides by text.
        Assert.Equal({tNew & "|2024/02/01 10:00:00", tOld & "|2024/01/01 10:00:00"}.OrderBy(Function(t) t), tListed)
        Assert.Equal({favouriteLine(tNew, "2024/02/01 10:00:00")}, File.ReadAllLines(getFavoritePath))
        ' The main window follows the saved file and keeps only tNew.
        Assert.Equal({tNew}, tForm.TxPath1.Items.Cast(Of String))
    End Sub

    Private Shared Function listedPaths(iManager As F020_FaboriteManager) As IEnumerable(Of String)
        Return iManager.ListView1.Items.Cast(Of ListViewItem).Select(Function(t) t.Text).OrderBy(Function(t) t)
    End Function

    'what the user picks in Mono's folder dialog
    Private Shared Function pick(iPath As String) As Func(Of Form, Boolean)
        Return Function(f)
                   If f.GetType.Name <> "DialogForm" Then
                       Return False
                   End If
                   ' The folder dialog's non-public owner field is read by reflection to set
                   ' SelectedPath before OK is pressed, or Cancel when iPath is Nothing.
                   Dim tDialog = CType(f.GetType.GetField("owner", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(f), FolderBrowserDialog)
                   tDialog.SelectedPath = iPath
                   Return pressButton(f, If(iPath Is Nothing, "Cancel", "OK"))
               End Function
    End Function

    <Fact>
    Public Sub J7_addAndEditRefuseADuplicateAndUnsavedChangesAreAskedFor()
        Dim tKept As String = newDir()
        Dim tAdded As String = newDir()
        Dim tEdited As String = newDir()
        File.WriteAllLines(getFavoritePath, {favouriteLine(tKept, "2024/01/01 10:00:00")})
        Dim tManager As New F020_FaboriteManager
        tManager.Show()
        ' Three dialog answers are queued for two Add clicks; the path with a trailing "\" still
        ' counts as the existing tKept and is refused once.
        For Each tStep In {pick(tKept & "\"), pick(Nothing), pick(tAdded)}
            dialogSteps.Enqueue(tStep)
        Next
        tManager.btAdd.PerformClick()
        tManager.btAdd.PerformClick()
        Assert.Equal({"このパスは既に登録されています。"}, messages)
        Assert.Equal({tKept, tAdded}.OrderBy(Function(t) t), listedPaths(tManager))

        tManager.ListView1.Items.Cast(Of ListViewItem).First(Function(t) t.Text = tKept).Selected = True
        dialogSteps.Enqueue(pick(tEdited))
        tManager.btEdit.PerformClick()
        Assert.Equal({tAdded, tEdited}.OrderBy(Function(t) t), listedPaths(tManager))
        ' Editing replaces both the path and its date.
        Assert.NotEqual("2024/01/01 10:00:00", tManager.ListView1.Items.Cast(Of ListViewItem).First(Function(t) t.Text = tEdited).SubItems(1).Text)

        tManager.ListView1.Columns(0).Width = 222
        msgBoxAnswer = DialogResult.Cancel
        tManager.Close()
        ' With unsaved changes, answering Cancel to the question keeps the manager open.
        Assert.True(tManager.Visible)
        msgBoxAnswer = DialogResult.OK
        tManager.Close()
        Assert.False(tManager.Visible)
        ' Closing with OK discards the unsaved changes, leaving the file as it was.
        Assert.Equal({favouriteLine(tKept, "2024/01/01 10:00:00")}, File.ReadAllLines(getFavoritePath))
        ' The column width is saved even so, under section ListView2, key "0".
        Assert.Equal("222", getIniData(getIniPath, "ListView2", "0", ""))
    End Sub

    <Fact>
    Public Sub J15_favouritesWrittenElsewhereShowInTheManagerUnlessItHoldsChanges()
        File.WriteAllLines(getFavoritePath, {favouriteLine("/a", "2024/01/01 10:00:00")})
        Dim tManager As New F020_FaboriteManager
        tManager.Show()
        File.WriteAllLines(getFavoritePath, {favouriteLine("/a", "2024/01/01 10:00:00"), favouriteLine("/b", "2024/01/02 10:00:00")})
        ' Without pending changes, an outside write reloads the list.
        Assert.True(pump(Function() tManager.ListView1.Items.Count = 2))

        tManager.ListView1.Items(0).Selected = True
        tManager.btRemove.PerformClick()
        ' The removal left unsaved changes, so this outside write must not be loaded.
        File.WriteAllLines(getFavoritePath, {favouriteLine("/c", "2024/01/03 10:00:00")})
        ' The test waits a short while with a condition that never holds, giving the watcher time
        ' to fire.
        pump(Function() False, 2)
        ' Only the manager's own removal shows; "/c" from the file was not loaded.
        Assert.Equal({"/b"}, listedPaths(tManager))
    End Sub

End Class
