Imports System.Reflection
Imports System.Threading

' Forms share one X display and one settings folder ($HOME, set by the test command).
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Base of the tests: starts each test without settings files, answers the dialogs that the forms
' open, and closes forms and removes all that the test wrote when it ends.
Public MustInherit Class FormTest
    Implements IDisposable

    Protected messages As New List(Of String)               'texts of the message boxes shown
    Protected msgBoxAnswer As DialogResult = DialogResult.OK
    Protected dialogSteps As New Queue(Of Func(Of Form, Boolean))   'for other modal dialogs, in turn
    Private WithEvents dialogTimer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private handled As New HashSet(Of Form)
    Private tempDirs As New List(Of String)
    Private oldPath As String = Environment.GetEnvironmentVariable("PATH")

    Public Sub New()
        'the test command points HOME at a new temporary folder: never remove a real user's settings
        If Not getIniPath().StartsWith(Path.GetTempPath) Then
            Throw New InvalidOperationException("HOME is not a temporary folder: " & getIniPath())
        End If
        deleteSettings()
        dialogTimer.Start()
    End Sub

    Private Sub deleteSettings()
        For Each tPath As String In {getIniPath(), getFavoritePath(), getKeywordLogPath(1), getKeywordLogPath(2)}
            File.Delete(tPath)
        Next
    End Sub

    Private Sub dialogTimer_Tick(sender As Object, e As EventArgs) Handles dialogTimer.Tick
        Dim tForm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(f) f.Modal AndAlso Not handled.Contains(f))
        If tForm Is Nothing Then
            Exit Sub
        End If
        If tForm.GetType.Name = "MessageBoxForm" Then
            handled.Add(tForm)
            messages.Add(CStr(tForm.GetType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(tForm)))
            tForm.DialogResult = msgBoxAnswer
        ElseIf dialogSteps.Count > 0 AndAlso dialogSteps.Peek()(tForm) Then
            dialogSteps.Dequeue()
        End If
    End Sub

    'Mono's folder dialog: its own OK or Cancel button
    Protected Shared Function pressButton(iForm As Form, iText As String) As Boolean
        If iForm.GetType.Name <> "DialogForm" Then
            Return False
        End If
        iForm.Controls.OfType(Of Button).First(Function(b) b.Text = iText).PerformClick()
        Return True
    End Function

    Protected Shared Function pump(iCondition As Func(Of Boolean), Optional iSeconds As Integer = 20) As Boolean
        Dim tEnd As Date = Now.AddSeconds(iSeconds)
        While Not iCondition() AndAlso Now < tEnd
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return iCondition()
    End Function

    Protected Shared Function openF010() As F010
        Dim tForm As New F010
        tForm.Show()
        Application.DoEvents()
        Return tForm
    End Function

    Protected Shared Sub search(iForm As F010)
        iForm.BtSearch.PerformClick()
        Assert.True(pump(Function() iForm.BtSearch.Enabled))
    End Sub

    'Private event handlers of a form, raised as the form's events would
    Protected Shared Sub raise(iForm As Form, iHandler As String, iArgs As EventArgs)
        iForm.GetType.GetMethod(iHandler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(iForm, {iForm, iArgs})
    End Sub

    Protected Function newDir(ParamArray iFiles As String()) As String
        Dim tDir As String = Path.Combine(Path.GetTempPath, "lorroto-" & Guid.NewGuid.ToString("N"))
        tempDirs.Add(tDir)
        Directory.CreateDirectory(tDir)
        For Each tFile As String In iFiles
            Directory.CreateDirectory(Path.GetDirectoryName(Path.Combine(tDir, tFile)))
            If Not tFile.EndsWith("/") Then
                File.WriteAllText(Path.Combine(tDir, tFile), "")
            End If
        Next
        Return tDir
    End Function

    'a recording explorer.exe (and EXPLORER.EXE) first on PATH; returns the file of its calls
    Protected Function recordExplorer() As String
        Dim tBin As String = newDir()
        File.WriteAllText(tBin & "/explorer.exe", "#!/bin/sh" & vbLf & "echo ""$*"" >> " & tBin & "/called" & vbLf)
        Process.Start("chmod", "+x " & tBin & "/explorer.exe").WaitForExit()
        Process.Start("ln", "-s explorer.exe " & tBin & "/EXPLORER.EXE").WaitForExit()
        Environment.SetEnvironmentVariable("PATH", tBin & ":" & oldPath)
        Return tBin & "/called"
    End Function

    Protected Shared Function calls(iFile As String, iCount As Integer) As String()
        pump(Function() File.Exists(iFile) AndAlso File.ReadAllLines(iFile).Length >= iCount, 5)
        Return If(File.Exists(iFile), File.ReadAllLines(iFile), {})
    End Function

    Protected Shared Function listed(iForm As F010, Optional iColumn As Integer = 1) As String()
        Return iForm.ListView1.Items.Cast(Of ListViewItem).Select(Function(t) t.SubItems(iColumn).Text).ToArray
    End Function

    'the built program, started under mono as the restart starts it (iRunner: a command put before mono)
    Protected Function startCopy(Optional iRunner As String = "") As Process
        Dim tExe As String = Path.Combine(newDir(), "LorroTo.exe")
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LorroTo.exe"), tExe)
        Return Process.Start("/bin/sh", "-c 'exec " & iRunner & " mono " & tExe & " ""<>restart<>""'")
    End Function

    Protected Shared Function commandLine(iProcess As Process) As String
        Try
            Return File.ReadAllText("/proc/" & iProcess.Id & "/cmdline")
        Catch ex As IOException
            Return ""
        End Try
    End Function

    'a window of this display by its name (Mono gives each control a window named by its text)
    Protected Shared Function waitWindow(iName As String, iSeconds As Integer) As String
        Dim tEnd As Date = Now.AddSeconds(iSeconds)
        Do
            Dim tNames As String() = xdotool("search --onlyvisible --name . getwindowname %@").Split(CChar(vbLf))
            If tNames.Contains(iName) Then
                Return xdotool("search --onlyvisible --name .").Split(CChar(vbLf))(Array.IndexOf(tNames, iName))
            End If
            Thread.Sleep(500)
        Loop While Now < tEnd
        Return Nothing
    End Function

    Protected Shared Function xdotool(iArgs As String) As String
        Dim tInfo As New ProcessStartInfo("xdotool", iArgs) With {.UseShellExecute = False, .RedirectStandardOutput = True, .StandardOutputEncoding = Text.Encoding.UTF8}
        Using tProcess As Process = Process.Start(tInfo)
            Return tProcess.StandardOutput.ReadToEnd
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each tForm As Form In Application.OpenForms.Cast(Of Form).ToList
            If TypeOf tForm Is F020_FaboriteManager Then
                CType(tForm, F020_FaboriteManager).dirty = False
            End If
            tForm.Close()
            tForm.Dispose()
        Next
        Application.DoEvents()
        dialogTimer.Dispose()
        Environment.SetEnvironmentVariable("PATH", oldPath)
        deleteSettings()
        For Each tDir As String In tempDirs
            Directory.Delete(tDir, True)
        Next
    End Sub

End Class
