Imports System.IO
Imports System.Linq
Imports AlbeNo.ServerApps.GUI

Public Class MainWindowTests

    <Fact>
    Public Sub SplashShowsTheVersionsThenTheWindowOpensOnStatusInitialized()
        Dim versions As String = Nothing
        ' A Windows Forms timer ticks only while messages are pumped. It therefore fires during
        ' the window's Load while the splash is up, and records the three version labels; the last
        ' tick before the splash closes wins.
        Dim peek As New Timer With {.Interval = 500}
        AddHandler peek.Tick, Sub()
                                  For Each splash As frmSplash In Application.OpenForms.OfType(Of frmSplash)()
                                      versions = splash.lblCoreVer.Text & " " & splash.lblServerLibVer.Text & " " & splash.lblServerAppVer.Text
                                  Next
                              End Sub
        peek.Start()
        Dim opened As DateTime = DateTime.Now
        Dim f As frmMain = OpenMainWindow()
        peek.Stop()

        ' Opening blocks while the splash shows, so it must take between 3.5 and 10 seconds; a
        ' skipped or stuck splash fails here.
        Assert.InRange((DateTime.Now - opened).TotalSeconds, 3.5, 10)
        Assert.Equal(AlbeNo.Core.AssInfo.AssemblyVersion.ToString(4) & " " & AlbeNo.Server.AssInfo.AssemblyVersion.ToString(4) & " " &
                     GetType(frmMain).Assembly.GetName().Version.ToString(4), versions)
        Assert.Equal("AlbeNo.ServerApps.GUI", GetType(frmMain).Assembly.GetName().Name)
        Assert.True(f.Visible)
        Assert.Equal("AlbeNo Server", f.Text)
        Assert.Same(f.tabStatus, f.tabMainTabList.SelectedTab)
        Assert.Equal("Initialized", f.lblStatus.Text)
        Assert.Equal({"&Server", "&Log"}, f.MenuBar1.Buttons.Cast(Of ToolStripItem).Select(Function(i) i.Text))
        Assert.Equal({True, False, False}, {f.BtnItm_Start.Enabled, f.BtnItm_Pause.Enabled, f.BtnItm_Stop.Enabled})
        f.Close()
    End Sub

    <Fact>
    Public Sub StartAndStopRunTheServerAndLeaveAFreshOne()
        Dim f As frmMain = OpenMainWindow()
        ' Starts through the toolbar button, whose click activates its buddy menu item, then
        ' checks the menu items' states.
        StartServer(f, f.BtnItm_Start)
        Assert.Equal({False, True, True}, {f.mnuServer_Start.Enabled, f.mnuServer_Pause.Enabled, f.mnuServer_Stop.Enabled})
        Assert.Contains("AlbeNo Server SUCCESSFULLY BOOTED.", f.txtLogDisplay.Text)
        Assert.Contains("Telnet Listener STARTED on 127.0.0.1:4000", f.txtLogDisplay.Text)
        Assert.True(TelnetAnswers())

        ' Stop is checked right after the click with no wait, so by the time it returns the status
        ' must be back and the port freed.
        f.mnuServer_Stop.PerformClick()
        Assert.Equal("Initialized", f.lblStatus.Text)
        Assert.Contains("AlbeNo Server SHUTTING-DOWN...", f.txtLogDisplay.Text)
        Assert.False(TelnetAnswers())

        StartServer(f, f.mnuServer_Start)
        Assert.True(TelnetAnswers())
        f.mnuServer_Stop.PerformClick()
        f.Close()
    End Sub

    <Fact>
    Public Sub LogSaveWritesTheLogAndClearEmptiesIt()
        Dim f As frmMain = OpenMainWindow()
        Assert.False(f.mnuLog_Save.Enabled)
        StartServer(f, f.mnuServer_Start)
        Assert.True(f.mnuLog_Save.Enabled And f.mnuLog_Clear.Enabled)

        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".log")
        f.LogSaveDlg.FileName = file
        ' The timer ticks inside the save click's message loop and presses the accept button of
        ' any open form that has one. It stops itself first so later ticks press nothing, and it
        ' copies OpenForms to an array since the press can close a form.
        Dim accept As New Timer With {.Interval = 500}
        AddHandler accept.Tick, Sub()
                                    For Each dlg As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                        If dlg.AcceptButton IsNot Nothing Then accept.Stop() : dlg.AcceptButton.PerformClick()
                                    Next
                                End Sub
        accept.Start()
        f.mnuLog_Save.PerformClick()
        accept.Stop()
        ' The file, read as ISO-8859-1 (code page 28591), must begin with the first 200 characters
        ' shown; the log must already hold at least 200, or Substring throws.
        Assert.StartsWith(f.txtLogDisplay.Text.Substring(0, 200), IO.File.ReadAllText(file, Text.Encoding.GetEncoding(28591)))
        IO.File.Delete(file)

        f.mnuLog_Clear.PerformClick()
        Assert.Equal("", f.txtLogDisplay.Text)
        Assert.False(f.mnuLog_Save.Enabled Or f.mnuLog_Clear.Enabled)
        f.Close()
    End Sub

    <Fact>
    Public Sub SubsystemsTabListsEachSubsystemAndKeepsItCurrent()
        Dim f As frmMain = OpenMainWindow()
        Dim rows As Func(Of String()) = Function() f.lstSubsystems.Items.Cast(Of ListViewItem).Select(
            Function(r) r.Text & " " & r.SubItems(1).Text & " " & r.SubItems(2).Text).ToArray()
        ' Each row reads name, status and source; before start only logging runs.
        Assert.Equal({"LoggingSystem Running Hardcoded", "NetworkSystem Not Loaded Hardcoded", "PlayerSystem Not Loaded Hardcoded"}, rows())
        StartServer(f, f.mnuServer_Start)
        Assert.Equal({"LoggingSystem Running Hardcoded", "NetworkSystem Running Hardcoded", "PlayerSystem Running Hardcoded"}, rows())
        f.Close()
    End Sub

    <Fact>
    Public Sub ShutdownAndExitClosesTheWindowAndStopsTheServer()
        Dim f As frmMain = OpenMainWindow()
        StartServer(f, f.mnuServer_Start)
        f.mnuServer_Exit.PerformClick()
        Assert.True(f.IsDisposed)
        Assert.False(TelnetAnswers())
    End Sub

End Class
