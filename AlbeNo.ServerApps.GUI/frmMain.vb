Imports System.ComponentModel
Imports AlbeNo.Core.MUD.Text
Imports AlbeNo.Server
Imports AlbeNo.Server.Logging
Imports AlbeNo.Server.SubsystemManagement

''' <summary>
''' This is the main window. It owns one server object, mirrors its status in the menus, shows its
''' log, and lists its subsystems with one row per name.
''' </summary>
Public Class frmMain

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ' ** Application variables
    Protected WithEvents pvServerApp As IThreadedServerApp
    Protected CurSelectedSubsystem As cSubsystemReference

    ' ** Primary application entry point
    <STAThread()> _
    Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMain)
    End Sub

    Private Sub frmMain_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' ** Before we show this form, show the splash form for the duration of this routine
        Me.Visible = False
        ' ShowDialog blocks until the splash form closes. This form stays hidden until then, and
        ' the server object is only created afterwards.
        Dim frmShowSplash As New frmSplash
        frmShowSplash.ShowDialog(Me)

        ' ** Show this object now
        Me.Visible = True

        ' ** Lets define the server object itself
        EstablishServerObject()
    End Sub

    Private Sub EstablishServerObject()
        ' ** Create the server object
        pvServerApp = New cServerApp

        ' ** Configure the subsystem manager
        AddHandler pvServerApp.SubsystemManager.OnSubsystemAdd, AddressOf Me.SubsystemManager_OnSubsystemAdd
        AddHandler pvServerApp.SubsystemManager.OnSubsystemRemove, AddressOf Me.SubsystemManager_OnSubsystemRemove
        AddHandler pvServerApp.SubsystemManager.OnSubsystemLoad, AddressOf Me.SubsystemManager_OnSubsystemLoad
        AddHandler pvServerApp.SubsystemManager.OnSubsystemUnload, AddressOf Me.SubsystemManager_OnSubsystemUnload
        AddHandler pvServerApp.SubsystemManager.OnSubsystemStatusChange, AddressOf Me.SubsystemManager_OnSubsystemStatusChange

        ' ** Configure our logger
        pvServerApp.LoggingSystem.Loggers.Add(New cTextBoxLogger(txtLogDisplay))

        ' ** Update the page(s)
        ServerApp_OnStatusChange(pvServerApp, eServerAppStatus.Uninitialized, _
                                 pvServerApp.ServerStatus)
        RefreshEntireSubsystemList()
        UpdateSubsystemPanel()
    End Sub

    Protected Sub ServerApp_OnStatusChange(ByVal vServerApp As IServerApp, _
                                           ByVal vOldStatus As eServerAppStatus, _
                                           ByVal vCurrentStatus As eServerAppStatus) _
                                           Handles pvServerApp.OnStatusChange

        ' ** The server thread raises this too: the window's controls are then updated on their
        '    own thread, while the server waits
        If InvokeRequired Then Invoke(New AppStatusChangeHandler(AddressOf ServerApp_OnStatusChange), vServerApp, vOldStatus, vCurrentStatus) : Exit Sub

        ' ** Disable or enable certain items given the new status
        Select Case vCurrentStatus
            ' While Initialized (a fresh server object) only Start is enabled. Uninitialized,
            ' Stopping and Disposed disable all three server commands.
            Case eServerAppStatus.Initialized
                ' ** It is in its starting routine.  Permit the start menu and tool icon
                mnuServer_Start.Enabled = True
                mnuServer_Pause.Enabled = False
                mnuServer_Stop.Enabled = False
            Case eServerAppStatus.Uninitialized
                mnuServer_Start.Enabled = False
                mnuServer_Pause.Enabled = False
                mnuServer_Stop.Enabled = False
            Case eServerAppStatus.Paused
                mnuServer_Start.Enabled = True
                mnuServer_Pause.Enabled = False
                mnuServer_Stop.Enabled = True
            Case eServerAppStatus.Running
                mnuServer_Start.Enabled = False
                mnuServer_Pause.Enabled = True
                mnuServer_Stop.Enabled = True
            Case eServerAppStatus.Stopping
                mnuServer_Pause.Enabled = False
                mnuServer_Start.Enabled = False
                mnuServer_Stop.Enabled = False
            Case eServerAppStatus.Stopped
                mnuServer_Start.Enabled = True
                mnuServer_Pause.Enabled = False
                mnuServer_Stop.Enabled = False
            Case eServerAppStatus.Disposed
                mnuServer_Start.Enabled = False
                mnuServer_Pause.Enabled = False
                mnuServer_Stop.Enabled = False
        End Select

        ' ** Update the status text
        lblStatus.Text = System.Enum.GetName(vCurrentStatus.GetType, vCurrentStatus)
    End Sub

    Private Sub txtLogDisplay_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtLogDisplay.TextChanged
        ' Moving the caret to the end of the text and scrolling to it keeps the newest log line in
        ' view each time the logger appends.
        txtLogDisplay.Select(txtLogDisplay.Text.Length, 1)
        txtLogDisplay.ScrollToCaret()

        ' Save and Clear are offered only while the log has text, so an empty log can be neither
        ' saved nor cleared.
        If txtLogDisplay.Text.Length = 0 Then
            mnuLog_Clear.Enabled = False
            mnuLog_Save.Enabled = False
        Else
            mnuLog_Clear.Enabled = True
            mnuLog_Save.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Stop is skipped when the server is already Stopped or Disposed. Any other state, including
    ''' Paused and Stopping, gets a Stop call on close.
    ''' </summary>
    Private Sub frmMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        ' ** Upon closing of this form, we should ensure that the server is shut down.
        If pvServerApp.ServerStatus = eServerAppStatus.Stopped Or pvServerApp.ServerStatus = eServerAppStatus.Disposed Then

        Else
            pvServerApp.Stop()
        End If
    End Sub

    Private Sub tabMainTabList_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tabMainTabList.SelectedIndexChanged
        ' Switching tabs scrolls the log back to the caret, which sits at the end of the text.
        txtLogDisplay.ScrollToCaret()
        UpdateSubsystemPanel()
    End Sub

    Private Sub mnuServer_Exit_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuServer_Exit.Activate
        Me.Close()
    End Sub

    ''' <summary>
    ''' The server is stopped and then replaced with a fresh instance. Assigning the WithEvents
    ''' field re-attaches OnStatusChange to the new object, and EstablishServerObject attaches the
    ''' subsystem manager events again.
    ''' </summary>
    Private Sub mnuServer_Stop_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuServer_Stop.Activate
        pvServerApp.Stop()

        ' ** Destroy the server object and reinstantiate it
        pvServerApp = Nothing

        EstablishServerObject()
    End Sub

    Private Sub mnuServer_Pause_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuServer_Pause.Activate

        ' ** Pause the server
        pvServerApp.Pause()
    End Sub

    Private Sub mnuServer_Start_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuServer_Start.Activate

        ' ** Start the server
        pvServerApp.Start()
    End Sub

    Private Sub mnuLog_Clear_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLog_Clear.Activate
        txtLogDisplay.Text = ""
        System.Array.Clear(txtLogDisplay.Lines, 0, txtLogDisplay.Lines.Length)
    End Sub

    Private Sub mnuLog_Save_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuLog_Save.Activate

        If LogSaveDlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Dim logFile As IO.FileStream = CType(LogSaveDlg.OpenFile(), IO.FileStream)
            logFile.Write(Library.ToByteArray(txtLogDisplay.Text), 0, txtLogDisplay.Text.Length)
            logFile.Close()
        End If
    End Sub

    Private Sub frmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        txtLogDisplay.ScrollToCaret()
    End Sub

#Region "Subsystem Management commands"

    Private Sub lstSubsystems_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstSubsystems.SelectedIndexChanged

        ' ** Update our reference to the subsystem that is currently selected
        If lstSubsystems.SelectedItems.Count > 0 Then
            ' MultiSelect is off, so item 0 is the only selected row. Its Tag holds the reference
            ' that GenerateSubsystemLVI stored.
            CurSelectedSubsystem = CType(lstSubsystems.SelectedItems.Item(0).Tag, _
                cSubsystemReference)
        Else
            CurSelectedSubsystem = Nothing
        End If

        UpdateSubsystemPanel()
    End Sub

    Public Sub SubsystemManager_OnSubsystemStatusChange(ByVal sender As Object, _
     ByVal e As System.EventArgs)
        If InvokeRequired Then Invoke(New EventHandler(AddressOf SubsystemManager_OnSubsystemStatusChange), sender, e) : Exit Sub

        ' ** This is called when SOMETHING internal to a subsystem has changed
        '    (shutdown nominally is an example)
        UpdateSubsystemLVI(CType(sender, cSubsystemReference))
        UpdateSubsystemPanel()
    End Sub

    Public Sub SubsystemManager_OnSubsystemAdd(ByVal sender As Object, _
     ByVal e As System.EventArgs)
        ' ** This is called when a subsystem is added - in an abstract sense
        RefreshEntireSubsystemList()
        ' This also ensures a row exists for the subsystem that raised the event.
        UpdateSubsystemLVI(CType(sender, cSubsystemReference))
        UpdateSubsystemPanel()
    End Sub

    Public Sub SubsystemManager_OnSubsystemRemove(ByVal sender As Object, _
    ByVal e As System.EventArgs)


        ' ** This is called when a subsystem has been removed
        If CurSelectedSubsystem IsNot Nothing Then
            ' The selection is dropped before the row is removed, so the panel never refers to a
            ' removed subsystem.
            If CurSelectedSubsystem.IsReferenceTo(sender) Then CurSelectedSubsystem = Nothing
        End If

        lstSubsystems.Items.Remove(GetSubsystemLVI(CType(sender, _
            cSubsystemReference)))

        UpdateSubsystemPanel()
    End Sub

    Public Sub SubsystemManager_OnSubsystemLoad(ByVal sender As Object, _
    ByVal e As System.EventArgs)
        If InvokeRequired Then Invoke(New EventHandler(AddressOf SubsystemManager_OnSubsystemLoad), sender, e) : Exit Sub
        ' ** This is called when a subsystem has been physically loaded
        UpdateSubsystemLVI(CType(sender, cSubsystemReference))
        UpdateSubsystemPanel()

        ' After a load or unload, every row is rebuilt, because the change can alter other
        ' subsystems' status or source columns as well.
        RefreshEntireSubsystemList()
    End Sub

    Public Sub SubsystemManager_OnSubsystemUnload(ByVal sender As Object, _
    ByVal e As System.EventArgs)
        If InvokeRequired Then Invoke(New EventHandler(AddressOf SubsystemManager_OnSubsystemUnload), sender, e) : Exit Sub
        ' ** This is called when a subsystem has been physically unloaded
        UpdateSubsystemLVI(CType(sender, cSubsystemReference))
        UpdateSubsystemPanel()

        RefreshEntireSubsystemList()
    End Sub

    Public Sub RefreshEntireSubsystemList()
        For Each SR As cSubsystemReference In _
            pvServerApp.SubsystemManager.AllSubsystems
            ' Each subsystem either replaces its existing row or gets a new one. Rows for
            ' subsystems no longer listed are not removed here.
            UpdateSubsystemLVI(SR)
        Next
    End Sub

    ' ** This is the one routine that does all the work on the bottom of the GUI
    Public Sub UpdateSubsystemPanel()

        ' With no server object there is nothing to list, so the rows are cleared.
        If pvServerApp Is Nothing Then
            lstSubsystems.Items.Clear() : Exit Sub
        End If


        ' ** Ensure a subsystem is selected
        If CurSelectedSubsystem Is Nothing Then Exit Sub

        ' ** Check the current state of the selected subsystem
        If Not CurSelectedSubsystem.IsLoaded Then
            ' ** Only a subsystem that has not been loaded may or may not be
            ' ** loadable.
            If CurSelectedSubsystem.IsLoadable Then
            Else
            End If
        ElseIf CurSelectedSubsystem.IsLoaded Then
            ' ** The subsystem is loaded.
            If CurSelectedSubsystem.Subsystem.Status = eServerSubsystemStatus.Initialized Or _
               CurSelectedSubsystem.Subsystem.Status = eServerSubsystemStatus.Stopped Or _
               CurSelectedSubsystem.Subsystem.Status = eServerSubsystemStatus.Paused Then
            ElseIf CurSelectedSubsystem.Subsystem.Status = eServerSubsystemStatus.Running Then
            End If

        End If
    End Sub

    Private Sub tmrSubsystemPanelUpdate_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrSubsystemPanelUpdate.Tick
        ' The timer fires every 1000 ms, but the panel is refreshed only while the Subsystems tab
        ' is visible.
        If tabSubsystems.Visible Then
            UpdateSubsystemPanel()
        End If
    End Sub

#Region "Subsystem List View Item Handling Code"

    Public Function GetSubsystemLVI(ByVal SR As cSubsystemReference) As ListViewItem
        For Each LVI As ListViewItem In lstSubsystems.Items
            Dim CSR As cSubsystemReference = CType(LVI.Tag, cSubsystemReference)
            ' Rows are matched by name, trimmed and compared case-insensitively, so " Core" and
            ' "core" map to the same row. Two subsystems whose names differ only in case or
            ' spacing share one row.
            If CSR.Name.Trim.ToLower = SR.Name.Trim.ToLower Then
                Return LVI
            End If
        Next
        ' Nothing here tells UpdateSubsystemLVI to add a new row.
        Return Nothing
    End Function

    Public Sub UpdateSubsystemLVI(ByVal SR As cSubsystemReference)
        Dim pLVI As ListViewItem = GetSubsystemLVI(SR)

        If pLVI Is Nothing Then
            pLVI = GenerateSubsystemLVI(SR)
            lstSubsystems.Items.Add(pLVI)
        Else
            ' The row is replaced rather than edited in place. GenerateSubsystemLVI re-applies
            ' Selected, so the current selection survives the replacement.
            lstSubsystems.Items(lstSubsystems.Items.IndexOf(pLVI)) = _
             GenerateSubsystemLVI(SR)
        End If
    End Sub

    Public Function GenerateSubsystemLVI(ByVal SR As cSubsystemReference) As ListViewItem
        ' ** This is the routine that masters the updating of the subsystem
        '    listview
        Dim pLVI As New ListViewItem
        ' Subitems follow the column order Name, Status, Source Type. The Source Location column
        ' is never filled.
        pLVI.Text = SR.Name

        If SR.IsLoaded Then
            ' Status is read through Subsystem, which is used only when IsLoaded is true.
            pLVI.SubItems.Add(SR.Subsystem.Status.ToString())
        Else
            pLVI.SubItems.Add("Not Loaded")
        End If

        If SR.IsLoadable Then
            ' Source is read only when IsLoadable is true. Otherwise the column shows "None".
            pLVI.SubItems.Add(SR.Source.SourceType.ToString())
        Else
            pLVI.SubItems.Add("None")
        End If

        ' ** Lets be sure this one is selected (if it is selected)
        If CurSelectedSubsystem IsNot Nothing Then
            ' The match goes through IsReferenceTo rather than the name comparison used by
            ' GetSubsystemLVI.
            If CurSelectedSubsystem.IsReferenceTo(SR) Then
                pLVI.Selected = True
            End If
        End If

        ' ** Lets also establish the tag
        pLVI.Tag = SR

        ' ** Return the new LVI
        Return pLVI
    End Function

#End Region

#Region "Subsystem Control Buttons"

    ' ** These commands dictate connection to subsystem buttons
    Private Sub btnSubsystemLoad_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubsystemLoad.Click
        ' ** Ensure a subsystem is selected
        If CurSelectedSubsystem Is Nothing Then Exit Sub

        ' ** Ensure this subsystem is loadable
        If CurSelectedSubsystem.IsLoadable = False Then Exit Sub

        ' ** Load this thing
        CurSelectedSubsystem.Load()
    End Sub

    Private Sub btnSubsystemUnload_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubsystemUnload.Click
        ' ** Ensure a subsystem is selected
        If CurSelectedSubsystem Is Nothing Then Exit Sub

        ' ** Unload this thing
        CurSelectedSubsystem.Unload()
    End Sub

    Private Sub btnSubsystemStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubsystemStart.Click
        ' ** Ensure a subsystem is selected
        If CurSelectedSubsystem Is Nothing Then Exit Sub

        ' ** Ensure this subsystem is loaded
        If CurSelectedSubsystem.IsLoaded = False Then Exit Sub

        ' ** Start this thing
        CurSelectedSubsystem.Subsystem.Start()
    End Sub

    Private Sub btnSubsystemStop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubsystemStop.Click
        ' ** Ensure a subsystem is selected
        If CurSelectedSubsystem Is Nothing Then Exit Sub

        ' ** Ensure this subsystem is loaded
        If CurSelectedSubsystem.IsLoaded = False Then Exit Sub

        ' ** Stop this thing
        CurSelectedSubsystem.Subsystem.Stop()
    End Sub

    Private Sub btnSubsystemInitialize_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSubsystemInitialize.Click
        ' ** Ensure a subsystem is selected
        If CurSelectedSubsystem Is Nothing Then Exit Sub

        ' ** Ensure this subsystem is loaded
        If CurSelectedSubsystem.IsLoaded = False Then Exit Sub

        ' ** Initialize this thing
        If CurSelectedSubsystem.Subsystem.Status = eServerSubsystemStatus.Uninitialized Then
            ' Initialize is called only from Uninitialized, and it receives the server object. Any
            ' other status leaves the subsystem untouched.
            CurSelectedSubsystem.Subsystem.Initialize(pvServerApp)
        Else
            Exit Sub
        End If

    End Sub

#End Region


#End Region

End Class
