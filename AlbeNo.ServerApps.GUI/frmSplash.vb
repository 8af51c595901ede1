''' <summary>
''' "Splash Screen" window.
''' </summary>
Partial Public Class frmSplash

    ' Duration of screen, elapse time and fade duration.
    Private WaitSeconds As Double
    Private WaitMSeconds As Double
    Private TotalElapsedMSeconds As Double

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Window Event Callbacks "
    ''' <summary>
    ''' Window load event callback for the form.
    ''' </summary>
    Private Sub frmSplash_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Set timer properties.
        Me.tmrMain.Enabled = False
        ' Splash screen for 4 seconds
        Me.WaitSeconds = 4      ' not a lot of resolution is used here, integers are used inside the play procedure. Don't set this too high.
        ' Convert to milliseconds.
        Me.WaitMSeconds = New TimeSpan(0, 0, Me.WaitSeconds).TotalMilliseconds
        ' Split the whole duration into a hundred ticks.
        Me.tmrMain.Interval = CInt(WaitMSeconds / 100)
        ' Initialize run-time variables.
        Me.TotalElapsedMSeconds = 0

        ' Setup and render the splash window.
        Me.Visible = True
        Me.Opacity = 0
        'Version ships with D-Lib version information!
        lblServerLibVer.Text = AlbeNo.Server.AssInfo.AssemblyVersion.ToString(4)
        lblServerAppVer.Text = AlbeNo.ServerApps.GUI.AssInfo.AssemblyVersion.ToString(4)
        lblCoreVer.Text = AlbeNo.Core.AssInfo.AssemblyVersion.ToString(4)

        ' Start fading in and playing.
        Me.tmrMain.Enabled = True
    End Sub

#End Region

#Region " Procedures "
    ''' <summary>
    ''' Calculate the window opacity.
    ''' </summary>
    Private Function CalcOpacity(ByVal ElapsedMSecs As Integer) As Double
        ' Simulates percentage calculations.  Uses doubles for accurate calculations.
        Dim FadeInTime As Double = 0.125
        Dim FadedTime As Double = 0
        Dim Marker As Double
        Dim FadeInMark As Double
        Dim FadeOutMark As Double
        Dim PercentMark As Double

        ' Works out to 0.5, the share of the run spent fully opaque, so the window fades in over
        ' the first quarter and fades out over the last.
        Marker = (1 / FadeInTime) / 2 * FadeInTime
        FadeInMark = 0.5 - (Marker / 2)        ' 0.25
        FadeOutMark = 0.5 + (Marker / 2)       ' 0.75
        ' Fraction of the whole run; 500 ms of 4000 gives 0.125 and a fade-in opacity of 0.5.
        PercentMark = (ElapsedMSecs / Me.WaitMSeconds)

        ' Calculate opacity fading in part.
        If PercentMark <= FadeInMark Then
            FadedTime = PercentMark / FadeInMark
        End If

        ' Make the opacity solid.
        If PercentMark > FadeInMark And PercentMark < FadeOutMark Then
            FadedTime = 1
        End If

        ' Calculate the opacity for the decline.
        If PercentMark >= FadeOutMark Then
            ' The fade-out span (1 - 0.75) equals FadeInMark, so dividing by it brings opacity to
            ' 0 at the end; 3500 ms of 4000 gives 0.875 and an opacity of 0.5.
            FadedTime = 1 - ((PercentMark - FadeOutMark) / FadeInMark)
        End If

        Return FadedTime

    End Function


#End Region

#Region "Timer Callback Handler"
    ''' <summary>
    ''' Each tick adds 40 ms (4000 / 100); the hundredth tick reaches 4000 exactly and closes the
    ''' window.
    ''' </summary>
    Private Sub tmrMain_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmrMain.Tick
        ' Calculate form height and new form opacity.

        ' Elapsed time
        Me.TotalElapsedMSeconds += tmrMain.Interval

        'New transparency and height
        Me.Opacity = CalcOpacity(TotalElapsedMSeconds)
        ' Height runs from 80 at zero opacity to 152 at full opacity, the designed client size, so
        ' the version rows below the logo are clipped until the window grows.
        Me.Height = CInt(CalcOpacity(TotalElapsedMSeconds) * 72 + 80)

        'Done?
        If Me.TotalElapsedMSeconds >= Me.WaitMSeconds Then
            'Splash screen done
            tmrMain.Enabled = False
            Me.Opacity = 1
            Me.Visible = True   ' ez fix for loading progress bar weirdness.
            Me.Close()
        End If
    End Sub
#End Region

    Private Sub frmSplash_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave

        Me.BringToFront()

    End Sub
End Class
