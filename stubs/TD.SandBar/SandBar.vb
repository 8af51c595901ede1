' Stand-in for TD.SandBar, a third-party menu and toolbar library that no package registry
' serves. It holds only the members the AlbeNo Server window calls, built on Windows Forms' own
' menu and tool strips.

''' <summary>
''' The kinds of item a menu bar or toolbar holds; each is a tool strip item.
''' </summary>
Public MustInherit Class ToolbarItemBase
    Inherits ToolStripMenuItem

    Public Enum ToolBarItemImportance
        Normal
    End Enum
End Class

''' <summary>
''' A title on a menu bar, opening a drop-down menu of its MenuItems.
''' </summary>
Public Class MenuBarItem
    Inherits ToolbarItemBase

    Public ReadOnly Property MenuItems() As ToolStripItemCollection
        Get
            Return DropDownItems
        End Get
    End Property
End Class

''' <summary>
''' An item of a drop-down menu; a click raises Activate.
''' </summary>
Public Class MenuButtonItem
    Inherits ToolStripMenuItem

    Public Event Activate As EventHandler

    Private pvBeginGroup As Boolean

    ''' <summary>
    ''' A separator goes before an item that begins a group, once the item is in its menu.
    ''' </summary>
    Public Property BeginGroup() As Boolean
        Get
            Return pvBeginGroup
        End Get
        Set(ByVal Value As Boolean)
            If Value And Not pvBeginGroup And Owner IsNot Nothing Then Owner.Items.Insert(Owner.Items.IndexOf(Me), New ToolStripSeparator)
            pvBeginGroup = Value
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        RaiseEvent Activate(Me, e)
    End Sub
End Class

''' <summary>
''' A toolbar button with an icon above its text. Clicking it activates its buddy menu item, and
''' it is enabled only while that item is.
''' </summary>
Public Class ButtonItem
    Inherits ToolbarItemBase

    Private pvIcon As Icon
    Private pvIconSize As Size = New Size(16, 16)
    Private pvBuddyMenu As MenuButtonItem

    Public Importance As ToolBarItemImportance

    Public Sub New()
        TextImageRelation = TextImageRelation.ImageAboveText
        ImageScaling = ToolStripItemImageScaling.None
    End Sub

    Public Property Icon() As Icon
        Get
            Return pvIcon
        End Get
        Set(ByVal Value As Icon)
            pvIcon = Value
            Image = New Bitmap(Value.ToBitmap(), pvIconSize)
        End Set
    End Property

    Public Property IconSize() As Size
        Get
            Return pvIconSize
        End Get
        Set(ByVal Value As Size)
            pvIconSize = Value
            If pvIcon IsNot Nothing Then Icon = pvIcon
        End Set
    End Property

    Public Property BuddyMenu() As MenuButtonItem
        Get
            Return pvBuddyMenu
        End Get
        Set(ByVal Value As MenuButtonItem)
            pvBuddyMenu = Value
            AddHandler Value.EnabledChanged, Sub() Enabled = pvBuddyMenu.Enabled
            Enabled = Value.Enabled
        End Set
    End Property

    Protected Overrides Sub OnClick(ByVal e As EventArgs)
        MyBase.OnClick(e)
        If pvBuddyMenu IsNot Nothing Then pvBuddyMenu.PerformClick()
    End Sub
End Class

''' <summary>
''' A menu bar; Buttons holds its MenuBarItems. It stays where its container places it.
''' </summary>
Public Class MenuBar
    Inherits MenuStrip

    Public Guid As Guid

    Public Sub New()
        Dock = DockStyle.None
    End Sub

    Public ReadOnly Property Buttons() As ToolStripItemCollection
        Get
            Return Items
        End Get
    End Property
End Class

''' <summary>
''' A toolbar; Buttons holds its ButtonItems. It stays where its container places it.
''' </summary>
Public Class ToolBar
    Inherits ToolStrip

    Public Guid As Guid
    Public DockLine As Integer

    Public Sub New()
        MyBase.New()
        Dock = DockStyle.None
    End Sub

    Public ReadOnly Property Buttons() As ToolStripItemCollection
        Get
            Return Items
        End Get
    End Property
End Class

''' <summary>
''' A docked container for bars, which keep the places the designer gives them.
''' </summary>
Public Class ToolBarContainer
    Inherits Panel

    Public Manager As SandBarManager
End Class

''' <summary>
''' Knows a form's four bar containers.
''' </summary>
Public Class SandBarManager
    Inherits System.ComponentModel.Component

    Public OwnerForm As Form
    Public TopContainer As ToolBarContainer
    Public BottomContainer As ToolBarContainer
    Public LeftContainer As ToolBarContainer
    Public RightContainer As ToolBarContainer
End Class
