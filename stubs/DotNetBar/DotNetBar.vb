Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Namespace Global.DevComponents.DotNetBar
    Public Enum eShortcut
        None = 0
        F1 = System.Windows.Forms.Keys.F1
        F5 = System.Windows.Forms.Keys.F5
        F7 = System.Windows.Forms.Keys.F7
        Del = System.Windows.Forms.Keys.Delete
        Ins = System.Windows.Forms.Keys.Insert
        CtrlA = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.A
        CtrlC = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C
        CtrlP = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P
        CtrlV = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V
        CtrlX = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X
        CtrlZ = System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Z
    End Enum
    Public Enum eDockSide
        None
        Left
        Right
        Top
        Bottom
    End Enum
    Public Enum eDotNetBarStyle
        Office2003
    End Enum
    Public Enum eGrabHandleStyle
        None
        Caption
        Office2003
        ResizeHandle
    End Enum
    Public Enum eHotTrackingStyle
        Image
        Underline
    End Enum
    Public Enum eButtonStyle
        [Default]
        ImageAndText
    End Enum
    Public Enum eBorderType
        None
        SingleLine
    End Enum
    Public Enum eLayoutType
        Toolbar
        TaskList
    End Enum
    Public Enum eBarImageSize
        [Default]
        Large
    End Enum
    Public Class ShortcutsCollection
        Inherits System.Collections.CollectionBase
        Public Sub Add(ByVal s As eShortcut)
        End Sub
    End Class
    Public Class SubItemsCollection
        Inherits System.Collections.CollectionBase
        Public Function Add(ByVal item As BaseItem) As Integer
        End Function
        Default Public ReadOnly Property Item(ByVal index As Integer) As BaseItem
            Get
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal name As String) As BaseItem
            Get
            End Get
        End Property
    End Class
    Public Class BaseItem
        Inherits System.ComponentModel.Component
        Public Property Name As String
        Public Property Text As String
        Public Property Enabled As Boolean
        Public Property Visible As Boolean
        Public Property Category As String
        Public Property BeginGroup As Boolean
        Public Property Tooltip As String
        Public Property Stretch As Boolean
        Public Property Expanded As Boolean
        Public ReadOnly Property SubItems As SubItemsCollection
            Get
            End Get
        End Property
        Public Overridable Function Copy() As BaseItem
        End Function
    End Class
    Public Class ButtonItem : Inherits BaseItem
        Public Sub New()
        End Sub
        Public Sub New(ByVal name As String)
        End Sub
        Public Sub New(ByVal name As String, ByVal text As String)
        End Sub
        Public Property Checked As Boolean
        Public Property ImageIndex As Integer
        Public Property DisabledImageIndex As Integer
        Public Property ButtonStyle As eButtonStyle
        Public Property ForeColor As System.Drawing.Color
        Public Property HotFontUnderline As Boolean
        Public Property HotTrackingStyle As eHotTrackingStyle
        Public ReadOnly Property Shortcuts As ShortcutsCollection
            Get
            End Get
        End Property
    End Class
    Public Class LabelItem : Inherits BaseItem
        Public Sub New(ByVal name As String)
        End Sub
        Public Property BackColor As System.Drawing.Color
        Public Property BorderType As eBorderType
        Public Property SingleLineColor As System.Drawing.Color
        Public Property TextAlignment As System.Drawing.StringAlignment
        Public Property Width As Integer
    End Class
    Public Class ComboBoxItem : Inherits BaseItem
        Public Sub New(ByVal name As String)
        End Sub
        Public Property ComboWidth As Integer
        Public ReadOnly Property ComboBoxEx As System.Windows.Forms.ComboBox
            Get
            End Get
        End Property
    End Class
    Public Class ProgressBarItem : Inherits BaseItem
        Public Sub New(ByVal name As String)
        End Sub
        Public Property Width As Integer
        Public Property Height As Integer
        Public Property Minimum As Integer
        Public Property Maximum As Integer
        Public Property Value As Integer
    End Class
    Public Class TabItem : Inherits System.ComponentModel.Component
        Public Sub New(ByVal container As System.ComponentModel.IContainer)
        End Sub
        Public Property Name As String
        Public Property Text As String
    End Class
    Public Class Bar : Inherits System.Windows.Forms.Control
        Public Sub New(ByVal text As String)
        End Sub
        Public ReadOnly Property Items As SubItemsCollection
            Get
            End Get
        End Property
        Public Property MenuBar As Boolean
        Public Property Stretch As Boolean
        Public Property CanCustomize As Boolean
        Public Property CustomBar As Boolean
        Public Property WrapItemsDock As Boolean
        Public Property WrapItemsFloat As Boolean
        Public Property DisplayMoreItemsOnMenu As Boolean
        Public Property DockSide As eDockSide
        Public Property DockLine As Integer
        Public Property CanHide As Boolean
        Public Property CanUndock As Boolean
        Public Property CanDockTop As Boolean
        Public Property CanDockBottom As Boolean
        Public Property CanDockLeft As Boolean
        Public Property CanDockRight As Boolean
        Public Property CanAutoHide As Boolean
        Public Property AutoHideVisible As Boolean
        Public Property GrabHandleStyle As eGrabHandleStyle
        Public Property ImageSize As eBarImageSize
        Public Property ItemSpacing As Integer
        Public Property LockDockPosition As Boolean
        Public Property LayoutType As eLayoutType
        Public Property EqualButtonSize As Boolean
        Public Property Style As eDotNetBarStyle
        Public Property DockedBorderStyle As eBorderType
    End Class
    Public Class DockSite : Inherits System.Windows.Forms.Panel
        Public Property BackgroundImageAlpha As Byte
    End Class
    Public Class BarsCollection
        Inherits System.Collections.CollectionBase
        Public Function Add(ByVal bar As Bar) As Integer
        End Function
        Default Public ReadOnly Property Item(ByVal index As Integer) As Bar
            Get
            End Get
        End Property
        Default Public ReadOnly Property Item(ByVal name As String) As Bar
            Get
            End Get
        End Property
    End Class
    Public Class DotNetBarManager : Inherits System.ComponentModel.Component
        Public Sub New(ByVal container As System.ComponentModel.IContainer)
        End Sub
        Public Event ItemClick As EventHandler
        Public ReadOnly Property Bars As BarsCollection
            Get
            End Get
        End Property
        Public ReadOnly Property Items As SubItemsCollection
            Get
            End Get
        End Property
        Public Function GetItem(ByVal name As String, ByVal fullSearch As Boolean) As BaseItem
        End Function
        Public ReadOnly Property AutoDispatchShortcuts As ShortcutsCollection
            Get
            End Get
        End Property
        Public Property Style As eDotNetBarStyle
        Public Property Images As System.Windows.Forms.ImageList
        Public Property ImagesLarge As System.Windows.Forms.ImageList
        Public Property ShowResetButton As Boolean
        Public Property AllowUserBarCustomize As Boolean
        Public Property AlwaysShowFullMenus As Boolean
        Public Property ShowShortcutKeysInToolTips As Boolean
        Public Property ShowCustomizeContextMenu As Boolean
        Public Property TopDockSite As DockSite
        Public Property BottomDockSite As DockSite
        Public Property LeftDockSite As DockSite
        Public Property RightDockSite As DockSite
        Public Property DefinitionName As String
        Public Property ParentForm As System.Windows.Forms.Form
    End Class
End Namespace
