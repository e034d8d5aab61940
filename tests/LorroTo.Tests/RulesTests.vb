' Rules the jobs rest on: the INI file and the folder the dialogs open at.
Public Class RulesTests
    Inherits FormTest

    <Fact>
    Public Sub iniNamesIgnoreCaseMissingGivesTheDefaultAndOtherLinesStay()
        Dim tPath As String = Path.Combine(newDir(), "x.ini")
        ' The file does not exist yet, so the default comes back.
        Assert.Equal("d", getIniData(tPath, "F010", "Path1", "d"))
        File.WriteAllLines(tPath, {"; note", "[F010]", "Path1=/a=b", "", "[Other]", "Key=1"})
        ' Section and key match ignoring case, and only the first '=' splits, so the value keeps
        ' "=b".
        Assert.Equal("/a=b", getIniData(tPath, "f010", "PATH1", "d"))
        Assert.Equal("d", getIniData(tPath, "F010", "Key", "d"))
        Assert.Equal("d", getIniData(tPath, "None", "Key", "d"))

        setIniData(tPath, "f010", "path1", "/c")
        setIniData(tPath, "F010", "Keyword", "k")
        setIniData(tPath, "ListView", "0", "99")
        ' The matched key is rewritten with the caller's casing, a new key goes after its
        ' section's last entry, and a missing section is appended.
        Assert.Equal({"; note", "[F010]", "path1=/c", "Keyword=k", "", "[Other]", "Key=1", "[ListView]", "0=99"}, File.ReadAllLines(tPath))
    End Sub

    <Fact>
    Public Sub theFolderDialogStartsAtTheNearestExistingFolder()
        Dim tDir As String = newDir("sub/")
        Assert.Equal(tDir & "/sub", getValidlDir(tDir & "/sub", "d"))
        ' Missing parts are dropped back to the nearest existing folder.
        Assert.Equal(tDir & "/sub", getValidlDir(tDir & "/sub/gone/deeper\", "d"))
        ' No part exists, so the default comes back.
        Assert.Equal("d", getValidlDir("gone/deeper", "d"))
    End Sub

End Class
