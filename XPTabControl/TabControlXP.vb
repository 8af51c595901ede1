Imports System.Runtime.InteropServices

<ToolboxBitmapAttribute(GetType(TabControlXP), "ToolBox.bmp")> _
Public Class TabControlXP

    ''' <summary>
    ''' Created once in the constructor around this control, so pages added through it become tabs
    ''' here.
    ''' </summary>
    Private tpc As TabPageCollectionXP

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        tpc = New TabPageCollectionXP(Me)
    End Sub

    Public ReadOnly Property TabPages() As TabPageCollectionXP
        Get
            Return tpc
        End Get
    End Property
End Class
