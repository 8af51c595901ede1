' Works the Subsystems tab's buttons on a running server, which act on the selected row of
' lstSubsystems, and checks the rows' statuses and the telnet port after each click.
Imports System.Linq
Imports AlbeNo.ServerApps.GUI

Public Class SubsystemButtonsTests

    <Fact>
    Public Sub ButtonsStopStartUnloadLoadInitializeAndStartTheSelectedSubsystem()
        Dim f As frmMain = OpenMainWindow()
        StartServer(f, f.mnuServer_Start)
        Dim status As Func(Of String, String) = Function(name) f.lstSubsystems.Items.Cast(Of ListViewItem).First(Function(r) r.Text = name).SubItems(1).Text

        ' Before the Subsystems tab is selected and a row chosen, Stop changes nothing.
        f.btnSubsystemStop.PerformClick()
        Assert.Equal("Running", status("NetworkSystem"))

        f.tabMainTabList.SelectedTab = f.tabSubsystems
        ' Row 1 is NetworkSystem, the second row listed.
        f.lstSubsystems.Items(1).Selected = True
        f.btnSubsystemStop.PerformClick()
        Assert.Equal("Stopped", status("NetworkSystem"))
        Assert.Contains("Telnet Listener on - 127.0.0.1:4000 STOPPED.", f.txtLogDisplay.Text)
        Assert.False(TelnetAnswers())
        f.btnSubsystemStart.PerformClick()
        Assert.Equal("Running", status("NetworkSystem"))

        f.btnSubsystemUnload.PerformClick()
        ' Unloading NetworkSystem also leaves PlayerSystem Disposed.
        Assert.Equal({"Not Loaded", "Disposed"}, {status("NetworkSystem"), status("PlayerSystem")})
        f.btnSubsystemLoad.PerformClick()
        Assert.Equal("Uninitialized", status("NetworkSystem"))
        f.btnSubsystemInitialize.PerformClick()
        Assert.Equal("Initialized", status("NetworkSystem"))
        f.btnSubsystemStart.PerformClick()
        Assert.Equal("Running", status("NetworkSystem"))
        Assert.True(TelnetAnswers())

        ' Closing the window must also close the telnet listener.
        f.Close()
        Assert.False(TelnetAnswers())
    End Sub

End Class
