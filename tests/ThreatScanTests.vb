<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' All tests share the My.Forms default instances and the process-wide environment variables, so
''' parallel runs are disabled for the whole assembly.
''' </summary>
Public Class ThreatScanTests
    ' Answers the message boxes that come up next, in turn, with the buttons of these texts.
    Private Shared Sub Answer(ByVal ParamArray replies() As String)
        ' Replies are used in the given order. For example, Answer("Yes", "OK") clicks Yes on one
        ' tick and OK on a later tick.
        Dim left As New Queue(Of String)(replies)
        ' A Windows Forms timer ticks on the UI thread, including while a modal box runs its own
        ' message loop, so it can click into that box.
        Dim ticker As New Timer With {.Interval = 100}
        AddHandler ticker.Tick, Sub()
                                    For Each box As Form In Application.OpenForms
                                        For Each reply As Control In box.Controls
                                            ' Only the direct child controls of each open form are
                                            ' checked against the next expected reply.
                                            If TypeOf reply Is Button AndAlso reply.Text = left.Peek() Then
                                                left.Dequeue()
                                                ' The timer stops as soon as the last reply is
                                                ' taken, so no later tick calls Peek on an empty
                                                ' queue, which would throw.
                                                If left.Count = 0 Then ticker.Stop()
                                                CType(reply, Button).PerformClick()
                                                ' Exit Sub allows at most one click per tick, so
                                                ' each reply waits for its own box.
                                                Exit Sub
                                            End If
                                        Next
                                    Next
                                End Sub
        ticker.Start()
    End Sub

    ' Starts a scan from console's button, as a user does.
    Private Shared Function OpenScan() As threatscan
        Global.RProtectS7.My.MyProject.Forms.console.Show()
        Global.RProtectS7.My.MyProject.Forms.console.startscan.PerformClick()
        Return Global.RProtectS7.My.MyProject.Forms.threatscan
    End Function

    ' Scans with %APPDATA% and %LOCALAPPDATA% in folder, until the scan window's timer stops.
    Private Shared Function ScanIn(ByVal folder As String) As threatscan
        ' These variables are set for the whole process and remain after the test, so later tests
        ' see them too.
        Environment.SetEnvironmentVariable("APPDATA", folder)
        Environment.SetEnvironmentVariable("LOCALAPPDATA", folder)
        Dim scan = OpenScan()
        Dim giveUp = Date.Now.AddSeconds(30)
        ' DoEvents lets the scan window's timer ticks run. The 30-second limit ends a scan that
        ' never stops, and the asserts then check whatever state it reached.
        While scan.Timer1.Enabled AndAlso Date.Now < giveUp
            Application.DoEvents()
        End While
        Return scan
    End Function

    ' Creates in folder the files of the database's SpyAxe and WinFixer entries.
    Private Shared Function Plant(ByVal folder As String) As String()
        Dim files = {Path.Combine(folder, "SpyAxe", "SpyAxe.exe"), Path.Combine(folder, "WinFixer", "WinFixer.exe")}
        For Each planted In files
            ' This also creates the random root folder, which does not exist before the first
            ' plant.
            Directory.CreateDirectory(Path.GetDirectoryName(planted))
            File.WriteAllText(planted, "")
        Next
        Return files
    End Function

    Private Shared Sub CloseAll()
        ' Closing disposes the default instances, so the next access through My.Forms builds fresh
        ' forms and a new scan.
        Global.RProtectS7.My.MyProject.Forms.threatscan.Close()
        Global.RProtectS7.My.MyProject.Forms.console.Close()
    End Sub

    <Fact>
    Public Sub StartShowsConsoleWhoseButtonOpensTheScan()
        Dim app = Global.RProtectS7.My.MyProject.Application
        Dim mainIsConsole, consoleShown, scanShown, consoleHidden As Boolean
        Dim info As String = ""
        Dim ticker As New Timer With {.Interval = 100}
        ' The checks run inside the message loop that app.Run starts. Their results go into
        ' captured locals, which are asserted after Run returns once the main form closes.
        AddHandler ticker.Tick, Sub()
                                    ticker.Stop()
                                    Dim main = Global.RProtectS7.My.MyProject.Forms.console
                                    mainIsConsole = app.ApplicationContext.MainForm Is main
                                    consoleShown = main.Visible
                                    main.startscan.PerformClick()
                                    Dim scan = Global.RProtectS7.My.MyProject.Forms.threatscan
                                    scanShown = scan.Visible
                                    consoleHidden = Not main.Visible
                                    info = scan.moreinfo.Text
                                    scan.Close()
                                    main.Close()
                                End Sub
        ticker.Start()
        app.Run(New String() {})
        Assert.True(mainIsConsole And consoleShown And scanShown And consoleHidden)
        Assert.StartsWith("Scanning threats....", info)
    End Sub

    <Fact>
    Public Sub CancelAnsweredNoGoesOnAndYesShowsConsoleAgain()
        Dim main = Global.RProtectS7.My.MyProject.Forms.console
        Dim scan = OpenScan()
        ' The reply timer is armed before the click, because the click shows a modal box and
        ' returns only after that box is answered.
        Answer("No")
        scan.endscan.PerformClick()
        Assert.True(scan.Visible)
        Assert.False(main.Visible)
        ' Confirming with Yes brings up a further box that is answered with OK.
        Answer("Yes", "OK")
        scan.endscan.PerformClick()
        Assert.True(scan.IsDisposed)
        Assert.True(main.Visible)
        main.Close()
    End Sub

    <Fact>
    Public Sub ScanReportsTheThreatFilesPresent()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim scan = ScanIn(folder)
        ' The random folder is still empty here, so no threats are counted.
        Assert.Equal("0", scan.infected.Text)
        Assert.False(scan.killspyware.Enabled)
        CloseAll()
        Plant(folder)
        scan = ScanIn(folder)
        Assert.Equal("2", scan.infected.Text)
        Assert.Contains("SpyAxe", scan.moreinfo.Text)
        Assert.Contains("WinFixer", scan.moreinfo.Text)
        Assert.True(scan.killspyware.Enabled)
        CloseAll()
    End Sub

    <Fact>
    Public Sub NeutralizeRemovesTheThreatFilesOnly()
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Dim planted = Plant(folder)
        ' A non-threat file in the same folder checks that removal deletes only the listed files,
        ' not their folder.
        Dim bystander = Path.Combine(folder, "SpyAxe", "readme.txt")
        File.WriteAllText(bystander, "")
        ScanIn(folder).killspyware.PerformClick()
        Assert.False(File.Exists(planted(0)) Or File.Exists(planted(1)))
        Assert.True(File.Exists(bystander))
        CloseAll()
    End Sub
End Class
