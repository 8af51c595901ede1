Imports System.Net.Sockets
Imports System.Threading
Imports AlbeNo.ServerApps.GUI

''' <summary>
''' Opens the AlbeNo Server window as the program does, pumping its messages while a test waits.
''' </summary>
Public Module GuiHelper

    ''' <summary>
    ''' Shows a new main window; its Load shows the splash first and returns once it has closed.
    ''' </summary>
    Public Function OpenMainWindow() As frmMain
        Dim f As New frmMain
        f.Show()
        Return f
    End Function

    Public Sub WaitFor(ByVal vCondition As Func(Of Boolean), ByVal vWhat As String)
        Dim giveUp As DateTime = DateTime.Now.AddSeconds(20)
        Do Until vCondition()
            If DateTime.Now > giveUp Then Throw New TimeoutException("Timed out waiting for " & vWhat)
            Application.DoEvents()
            Thread.Sleep(10)
        Loop
    End Sub

    Public Sub StartServer(ByVal f As frmMain, ByVal vStartItem As ToolStripItem)
        vStartItem.PerformClick()
        WaitFor(Function() f.lblStatus.Text = "Running", "the server to run")
    End Sub

    Public Function TelnetAnswers() As Boolean
        Try
            Using c As New TcpClient("127.0.0.1", 4000)
                Return True
            End Using
        Catch ex As SocketException
            Return False
        End Try
    End Function

End Module
