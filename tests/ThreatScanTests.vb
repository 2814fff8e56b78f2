<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ThreatScanTests
    ' Answers the message boxes that come up next, in turn, with the buttons of these texts.
    Private Shared Sub Answer(ByVal ParamArray replies() As String)
        Dim left As New Queue(Of String)(replies)
        Dim ticker As New Timer With {.Interval = 100}
        AddHandler ticker.Tick, Sub()
                                    For Each box As Form In Application.OpenForms
                                        For Each reply As Control In box.Controls
                                            If TypeOf reply Is Button AndAlso reply.Text = left.Peek() Then
                                                left.Dequeue()
                                                If left.Count = 0 Then ticker.Stop()
                                                CType(reply, Button).PerformClick()
                                                Exit Sub
                                            End If
                                        Next
                                    Next
                                End Sub
        ticker.Start()
    End Sub

    <Fact>
    Public Sub StartShowsConsoleWhoseButtonOpensTheScan()
        Dim app = Global.RProtectS7.My.MyProject.Application
        Dim mainIsConsole, consoleShown, scanShown, consoleHidden As Boolean
        Dim info As String = ""
        Dim ticker As New Timer With {.Interval = 100}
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
        main.Show()
        main.startscan.PerformClick()
        Dim scan = Global.RProtectS7.My.MyProject.Forms.threatscan
        Answer("No")
        scan.endscan.PerformClick()
        Assert.True(scan.Visible)
        Assert.False(main.Visible)
        Answer("Yes", "OK")
        scan.endscan.PerformClick()
        Assert.True(scan.IsDisposed)
        Assert.True(main.Visible)
        main.Close()
    End Sub
End Class
