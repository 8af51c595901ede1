' Paints a tab page's background with the themed tab body when the application runs with visual
' styles, and otherwise falls back to the standard background. On each background paint,
' AppIsXPThemed checks the common controls version and the theme state. If that check and
' UseXPStyles both hold, TabBrush renders the body part into a bitmap at least as tall as the area
' being painted. It turns that bitmap into a texture brush kept in bBrush, which then fills the
' clip rectangle. The brush stays alive between paints and is released when the page is disposed.
Imports System.Runtime.InteropServices
Imports System.ComponentModel

Public Class TabPageXP
    Inherits TabPage

    ''' <summary>
    ''' Matches the native version block that DllGetVersion fills; cbSize must hold its marshaled
    ''' size before the call.
    ''' </summary>
    Private Structure DLLVERSIONINFO
        Friend cbSize As Integer
        Friend dwMajorVersion As Integer
        Friend dwMinorVersion As Integer
        Friend dwBuildNumber As Integer
        Friend dwPlatformID As Integer
    End Structure

    ''' <summary>
    ''' Size kinds for GetThemePartSize; TabBrush asks for TS_TRUE.
    ''' </summary>
    Private Enum THEMESIZE As Integer
        TS_MIN = 0
        TS_TRUE = 1
        TS_DRAW = 2
    End Enum

    Private Const TABP_PANE As Integer = 9
    Private Const TABP_BODY As Integer = 10

    Private Const TMT_BORDERCOLOR As Integer = 3801
    Private Const TMT_FILLCOLOR As Integer = 3802
    Private Const TMT_TEXTCOLOR As Integer = 3803
    Private Const TMT_EDGELIGHTCOLOR As Integer = 3804
    Private Const TMT_EDGEHIGHLIGHTCOLOR As Integer = 3805
    Private Const TMT_EDGESHADOWCOLOR As Integer = 3806
    Private Const TMT_EDGEDKSHADOWCOLOR As Integer = 3807
    Private Const TMT_EDGEFILLCOLOR As Integer = 3808
    Private Const TMT_TRANSPARENTCOLOR As Integer = 3809
    Private Const TMT_GRADIENTCOLOR1 As Integer = 3810
    Private Const TMT_GRADIENTCOLOR2 As Integer = 3811
    Private Const TMT_GRADIENTCOLOR3 As Integer = 3812
    Private Const TMT_GRADIENTCOLOR4 As Integer = 3813
    Private Const TMT_GRADIENTCOLOR5 As Integer = 3814
    Private Const TMT_SHADOWCOLOR As Integer = 3815
    Private Const TMT_GLOWCOLOR As Integer = 3816
    Private Const TMT_TEXTBORDERCOLOR As Integer = 3817
    Private Const TMT_TEXTSHADOWCOLOR As Integer = 3818
    Private Const TMT_GLYPHTEXTCOLOR As Integer = 3819
    Private Const TMT_GLYPHTRANSPARENTCOLOR As Integer = 3820
    Private Const TMT_FILLCOLORHINT As Integer = 3821
    Private Const TMT_BORDERCOLORHINT As Integer = 3822
    Private Const TMT_ACCENTCOLORHINT As Integer = 3823

    ''' <summary>
    ''' Set by UseXPStyles and by both constructors, which start it as True.
    ''' </summary>
    Private bStyled As Boolean
    ''' <summary>
    ''' Rebuilt by TabBrush on each themed background paint and used by OnPaintBackground straight
    ''' after.
    ''' </summary>
    Private bBrush As Brush


    Private Declare Function DllGetVersion Lib "Comctl32.dll" (ByRef pdvi As _
    DLLVERSIONINFO) As Integer

    Private Declare Function IsAppThemed Lib "uxtheme.dll" () As Boolean

    Private Declare Unicode Function OpenThemeData Lib "uxtheme.dll" (ByVal hwnd As IntPtr, ByVal pszClassList As String) As IntPtr

    Private Declare Function GetThemePartSize Lib "uxtheme.dll" (ByVal hTheme As IntPtr, ByVal hdc As IntPtr, ByVal iPartId As Integer, ByVal iStateId As Integer, ByRef prc As System.Drawing.Rectangle, ByVal eSize As THEMESIZE, ByRef psz As System.Drawing.Size) As Integer

    Private Declare Function GetThemeColor Lib "uxtheme.dll" (ByVal hTheme As IntPtr, ByVal iPartId As Integer, ByVal iStateId As Integer, ByVal iPropId As Integer, ByRef pColor As Integer) As Long

    Private Declare Function DrawThemeBackground Lib "uxtheme.dll" (ByVal hTheme As IntPtr, ByVal hdc As IntPtr, ByVal iPartId As Integer, ByVal iStateId As Integer, ByRef pRect As Rectangle, ByVal pClipRect As IntPtr) As Integer

    Private Declare Function CloseThemeData Lib "uxtheme.dll" (ByVal htheme As IntPtr) As Integer

    Private ReadOnly Property AppIsXPThemed() As Boolean
        Get
            Dim TrueXP As Boolean
            Dim dvi As New DLLVERSIONINFO()
            ' Five Integers marshal to 20 bytes, which tells the native call which structure
            ' layout it was given.
            dvi.cbSize = Marshal.SizeOf(dvi)
            ' Themed drawing needs common controls version 6 and an application theme; lacking
            ' either gives False, and so does lacking common controls altogether.
            Try
                DllGetVersion(dvi)
            Catch ex As DllNotFoundException
                Return False
            End Try
            If dvi.dwMajorVersion >= 6 Then
                If IsAppThemed() Then
                    TrueXP = True
                End If
            End If
            Return TrueXP
        End Get
    End Property

    <Description("Enables/Disables Visual Styles on the TabPage. Valid only in WidowsXP."), _
    Category("Appearance")> _
    Public Property UseXPStyles() As Boolean

        Get
            Return bStyled
        End Get

        Set(ByVal Value As Boolean)
            ' Repaints the display area and then each child control, so the new setting shows at
            ' once; a child whose Invalidate raises an error is passed over by the error handler.
            bStyled = Value
            Me.Invalidate(Me.DisplayRectangle)
            Dim ctrl As Control

            For Each ctrl In Controls

                On Error Resume Next

                ctrl.Invalidate()

            Next

        End Set
    End Property

    Public Sub New()
        MyBase.New()

        bStyled = True
    End Sub

    Public Sub New(ByVal Text As String)
        MyBase.New()

        bStyled = True

        ' An empty caption is replaced by the control's Name property.
        If Text = "" Then Text = Name

        MyBase.Text = Text

    End Sub

    Protected Overloads Overrides Sub OnPaintBackground(ByVal pevent As _
        System.Windows.Forms.PaintEventArgs)

        ' Only the area being repainted is filled, so the brush height is matched to this
        ' rectangle and not to the whole page.
        Dim mRC As Rectangle = pevent.ClipRectangle


        ' And evaluates both operands, so the theme check runs on every paint even when
        ' UseXPStyles is False.
        If UseXPStyles And AppIsXPThemed Then

            TabBrush(mRC.Height)

            pevent.Graphics.FillRectangle(bBrush, mRC)
        Else
            MyBase.OnPaintBackground(pevent)

        End If

    End Sub

    Private Sub TabBrush(ByVal h As Integer)
        Dim bmp As Bitmap

        ' Opens theme data for the TAB class on this page's handle; it is closed again before the
        ' brush is built.
        Dim hTh As IntPtr = OpenThemeData(MyBase.Handle, "TAB")
        Dim SZ As New Size
        ' Asks for the true size of the body part, passing DisplayRectangle as the bounding
        ' rectangle.
        GetThemePartSize(hTh, IntPtr.Zero, TABP_BODY, 0, MyBase.DisplayRectangle, THEMESIZE.TS_TRUE, SZ)

        ' Grows the bitmap to cover the paint area. For example, a part height of 300 and a clip
        ' height of 450 give a bitmap 450 pixels tall, while the width stays the part width.
        If h > SZ.Height Then SZ.Height = h

        bmp = New Bitmap(SZ.Width, SZ.Height)

        Dim Gfx As Graphics = Graphics.FromImage(bmp)

        ' The theme call draws through a device context, so the bitmap's Graphics lends its HDC
        ' and takes it back before the Graphics is disposed.
        Dim DC As IntPtr = Gfx.GetHdc()
        Dim r As New Rectangle(0, 0, SZ.Width, SZ.Height)
        ' State 0 with no clip rectangle paints the body part over the whole bitmap.
        DrawThemeBackground(hTh, DC, TABP_BODY, 0, r, IntPtr.Zero)
        Gfx.ReleaseHdc(DC)
        CloseThemeData(hTh)

        ' The brush tiles the bitmap, so a fill wider than the part width repeats it. The brush of
        ' the previous paint is released first.
        If bBrush IsNot Nothing Then bBrush.Dispose()
        bBrush = New TextureBrush(bmp)
        bmp.Dispose()
        Gfx.Dispose()
    End Sub

    ''' <summary>
    ''' Releases the last brush built by TabBrush when the page is disposed.
    ''' </summary>
    Private Sub TabPageXP_Disposed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If bBrush IsNot Nothing Then bBrush.Dispose()
    End Sub
End Class
