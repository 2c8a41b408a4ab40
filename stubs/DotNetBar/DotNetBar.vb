' Stand-in for the DevComponents.DotNetBar library (DotNetBarManager with its bars, menu items,
' toolbar buttons, task pane and status bar). It holds only the members the program calls and is
' written from those callers, on top of the standard Windows Forms MenuStrip, ToolStrip and
' StatusStrip: each Bar hosts one live strip, and each item owns the ToolStripItem that shows it.
' Items are linked by Name under one manager, and every click, menu opening, shortcut key and zoom
' combo change reaches the program through the one ItemClick event of the manager.
Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Namespace Global.DevComponents.DotNetBar
    ''' <summary>
    ''' Shortcut keys. Every value equals its System.Windows.Forms.Keys code, because the program
    ''' casts Keys values (such as Keys.Control Or Keys.S) to this type.
    ''' </summary>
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
    ''' <summary>
    ''' The kind of strip an item is shown on. Sub-items always show as menu items.
    ''' </summary>
    Friend Enum HostKind
        Menu
        Toolbar
        Status
        TaskList
    End Enum

    Public Class ShortcutsCollection
        Inherits System.Collections.CollectionBase
        Public Sub Add(ByVal s As eShortcut)
            List.Add(s)
        End Sub
        Friend Function Contains(ByVal keyData As Keys) As Boolean
            Return List.Contains(CType(keyData, eShortcut))
        End Function
        ''' <summary>
        ''' The first shortcut as menu text, such as "Ctrl+S"; "" when there is none.
        ''' </summary>
        Friend Function FirstText() As String
            If List.Count = 0 Then Return ""
            Return TypeDescriptor.GetConverter(GetType(Keys)).ConvertToString(CType(List(0), Keys))
        End Function
    End Class

    ''' <summary>
    ''' One collection type serves Bar.Items, BaseItem.SubItems and DotNetBarManager.Items. Its owner
    ''' becomes the parent of each item added, and a bar or item that shows the collection refills
    ''' its strip, so items added after the bar is docked appear too.
    ''' </summary>
    Public Class SubItemsCollection
        Inherits System.Collections.CollectionBase
        Private ReadOnly m_objOwner As Object
        Friend Sub New(ByVal owner As Object)
            m_objOwner = owner
        End Sub
        Public Function Add(ByVal item As BaseItem) As Integer
            Return List.Add(item)
        End Function
        Default Public ReadOnly Property Item(ByVal index As Integer) As BaseItem
            Get
                Return DirectCast(List(index), BaseItem)
            End Get
        End Property
        ''' <summary>
        ''' The first item with that Name, or Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As BaseItem
            Get
                For Each objItem As BaseItem In List
                    If objItem.Name = name Then Return objItem
                Next
                Return Nothing
            End Get
        End Property
        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            DirectCast(value, BaseItem).m_objParent = m_objOwner
            If TypeOf m_objOwner Is Bar Then
                DirectCast(m_objOwner, Bar).Rebuild()
            ElseIf TypeOf m_objOwner Is BaseItem Then
                DirectCast(m_objOwner, BaseItem).FillDropDown()
            End If
        End Sub
        ''' <summary>
        ''' Adds every item of the collection, each followed by the items below it, to the list.
        ''' </summary>
        Friend Sub CollectInto(ByVal items As List(Of BaseItem))
            For Each objItem As BaseItem In List
                items.Add(objItem)
                objItem.SubItems.CollectInto(items)
            Next
        End Sub
        ''' <summary>
        ''' Refills a strip's item list with the views of these items; BeginGroup puts a separator
        ''' before an item that is not the first.
        ''' </summary>
        Friend Sub ShowOn(ByVal target As ToolStripItemCollection, ByVal kind As HostKind)
            target.Clear()
            For Each objItem As BaseItem In List
                Dim objView As ToolStripItem = objItem.GetView(kind)
                If objItem.BeginGroup AndAlso target.Count > 0 Then target.Add(objItem.Separator)
                target.Add(objView)
            Next
        End Sub
    End Class

    ''' <summary>
    ''' Base of all items. Enabled, Visible and Text (and Checked on ButtonItem) are shared by every
    ''' item with the same Name under the same manager: setting one sets them all.
    ''' </summary>
    Public Class BaseItem
        Inherits System.ComponentModel.Component
        Private m_strText As String = ""
        Private m_blnEnabled As Boolean = True
        Private m_blnVisible As Boolean = True
        Private m_blnExpanded As Boolean
        ''' <summary>Set while the drop-down opens, so Expanded from ItemClick does not reopen it.</summary>
        Private m_blnOpening As Boolean
        ''' <summary>The Bar, BaseItem or DotNetBarManager whose collection holds this item.</summary>
        Friend m_objParent As Object
        ''' <summary>The strip item that shows this item, Nothing until a bar shows it.</summary>
        Friend m_objView As ToolStripItem
        Friend m_eKind As HostKind
        Friend ReadOnly Separator As New ToolStripSeparator()

        Public Sub New()
            SubItems = New SubItemsCollection(Me)
        End Sub
        Public Property Name As String = ""
        Public Property Text As String
            Get
                Return m_strText
            End Get
            Set(ByVal value As String)
                Share(Sub(objItem) objItem.m_strText = value)
            End Set
        End Property
        Public Property Enabled As Boolean
            Get
                Return m_blnEnabled
            End Get
            Set(ByVal value As Boolean)
                Share(Sub(objItem) objItem.m_blnEnabled = value)
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return m_blnVisible
            End Get
            Set(ByVal value As Boolean)
                Share(Sub(objItem) objItem.m_blnVisible = value)
            End Set
        End Property
        Public Property Category As String
        Public Property BeginGroup As Boolean
        Public Property Tooltip As String = ""
        ''' <summary>
        ''' A stretched label on a status bar takes the spare width (Spring).
        ''' </summary>
        Public Property Stretch As Boolean
        ''' <summary>
        ''' True opens the item's drop-down, False closes it.
        ''' </summary>
        Public Property Expanded As Boolean
            Get
                Return m_blnExpanded
            End Get
            Set(ByVal value As Boolean)
                m_blnExpanded = value
                Dim objDropDown As ToolStripDropDownItem = TryCast(m_objView, ToolStripDropDownItem)
                If objDropDown Is Nothing OrElse m_blnOpening Then Return
                If value Then objDropDown.ShowDropDown() Else objDropDown.HideDropDown()
            End Set
        End Property
        Public ReadOnly Property SubItems As SubItemsCollection
        ''' <summary>
        ''' A new item with the same Name, state and (copied) sub-items; it is linked to the
        ''' original by Name once both are under one manager.
        ''' </summary>
        Public Overridable Function Copy() As BaseItem
            Dim objCopy As BaseItem = NewCopy()
            objCopy.Name = Name
            objCopy.m_strText = m_strText
            objCopy.m_blnEnabled = m_blnEnabled
            objCopy.m_blnVisible = m_blnVisible
            objCopy.Stretch = Stretch
            objCopy.Tooltip = Tooltip
            objCopy.Category = Category
            objCopy.BeginGroup = BeginGroup
            For Each objSub As BaseItem In SubItems
                objCopy.SubItems.Add(objSub.Copy())
            Next
            Return objCopy
        End Function
        ''' <summary>
        ''' A new instance of the item's own type carrying the type's own properties.
        ''' </summary>
        Friend Overridable Function NewCopy() As BaseItem
            Return New BaseItem()
        End Function

        ''' <summary>
        ''' The manager above this item, found through its parents; Nothing while it is unattached.
        ''' </summary>
        Friend ReadOnly Property Manager As DotNetBarManager
            Get
                Dim objRoot As Object = Root()
                If TypeOf objRoot Is Bar Then Return DirectCast(objRoot, Bar).m_objManager
                Return TryCast(objRoot, DotNetBarManager)
            End Get
        End Property
        Friend ReadOnly Property ContainerBar As Bar
            Get
                Return TryCast(Root(), Bar)
            End Get
        End Property
        Private Function Root() As Object
            Dim objNode As Object = m_objParent
            Do While TypeOf objNode Is BaseItem
                objNode = DirectCast(objNode, BaseItem).m_objParent
            Loop
            Return objNode
        End Function
        ''' <summary>
        ''' Applies a change to this item and to every item of the same Name under its manager,
        ''' then updates what each of them shows.
        ''' </summary>
        Friend Sub Share(ByVal change As Action(Of BaseItem))
            Dim colLinked As New List(Of BaseItem)
            Dim objManager As DotNetBarManager = Manager
            If objManager IsNot Nothing AndAlso Name <> "" Then
                colLinked = objManager.AllItems().FindAll(Function(objItem) objItem.Name = Name)
            End If
            If Not colLinked.Contains(Me) Then colLinked.Add(Me)
            For Each objItem As BaseItem In colLinked
                change(objItem)
                objItem.ApplyView()
            Next
        End Sub
        ''' <summary>
        ''' The view for this kind of strip, made on first use and brought up to date.
        ''' </summary>
        Friend Function GetView(ByVal kind As HostKind) As ToolStripItem
            If m_objView Is Nothing OrElse m_eKind <> kind Then
                m_eKind = kind
                m_objView = CreateView(kind)
                AddHandler m_objView.Click, AddressOf View_Click
                Dim objDropDown As ToolStripDropDownItem = TryCast(m_objView, ToolStripDropDownItem)
                If objDropDown IsNot Nothing Then AddHandler objDropDown.DropDownOpening, AddressOf View_DropDownOpening
                FillDropDown()
            End If
            ApplyView()
            Return m_objView
        End Function
        Friend Overridable Function CreateView(ByVal kind As HostKind) As ToolStripItem
            Return New ToolStripLabel()
        End Function
        ''' <summary>
        ''' Shows the sub-items as the drop-down of this item's view, if it has one.
        ''' </summary>
        Friend Sub FillDropDown()
            Dim objDropDown As ToolStripDropDownItem = TryCast(m_objView, ToolStripDropDownItem)
            If objDropDown IsNot Nothing Then SubItems.ShowOn(objDropDown.DropDownItems, HostKind.Menu)
        End Sub
        ''' <summary>
        ''' Copies the item's state to its view. Hosted controls (combo, progress bar) keep their own
        ''' text.
        ''' </summary>
        Friend Overridable Sub ApplyView()
            If m_objView Is Nothing Then Return
            m_objView.Name = Name
            If Not TypeOf m_objView Is ToolStripControlHost Then m_objView.Text = m_strText
            m_objView.Enabled = m_blnEnabled
            m_objView.Visible = m_blnVisible
            m_objView.ToolTipText = Tooltip
            Separator.Visible = m_blnVisible
        End Sub
        Friend Sub RaiseItemClick()
            Dim objManager As DotNetBarManager = Manager
            If objManager IsNot Nothing Then objManager.OnItemClick(Me)
        End Sub
        ''' <summary>
        ''' Items with sub-items report the opening of their drop-down instead of the click.
        ''' </summary>
        Private Sub View_Click(ByVal sender As Object, ByVal e As EventArgs)
            If SubItems.Count = 0 Then RaiseItemClick()
        End Sub
        ''' <summary>
        ''' Mono opens (and reports opening) the drop-down of every menu item on mouse down, even
        ''' of one without sub-items, whose click follows on mouse up; only real drop-downs count.
        ''' </summary>
        Private Sub View_DropDownOpening(ByVal sender As Object, ByVal e As EventArgs)
            If m_blnOpening OrElse SubItems.Count = 0 Then Return
            m_blnOpening = True
            Try
                RaiseItemClick()
            Finally
                m_blnOpening = False
            End Try
        End Sub
    End Class

    ''' <summary>
    ''' A command: a menu item in menus and drop-downs, a button on a toolbar (a drop-down button
    ''' when it has sub-items) and a left-aligned image-and-text link in a task list.
    ''' </summary>
    Public Class ButtonItem : Inherits BaseItem
        Private m_blnChecked As Boolean
        Public Sub New()
        End Sub
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
        Public Sub New(ByVal name As String, ByVal text As String)
            Me.Name = name
            Me.Text = text
        End Sub
        ''' <summary>
        ''' Shows a check mark. A click never changes it; the program toggles it in ItemClick.
        ''' </summary>
        Public Property Checked As Boolean
            Get
                Return m_blnChecked
            End Get
            Set(ByVal value As Boolean)
                Share(Sub(objItem) If TypeOf objItem Is ButtonItem Then DirectCast(objItem, ButtonItem).m_blnChecked = value)
            End Set
        End Property
        ''' <summary>
        ''' Indexes into the manager's image lists; -1 is no image. The disabled image is shown
        ''' while the item is disabled, otherwise the strip greys the normal one.
        ''' </summary>
        Public Property ImageIndex As Integer = -1
        Public Property DisabledImageIndex As Integer = -1
        Public Property ButtonStyle As eButtonStyle
        Public Property ForeColor As System.Drawing.Color
        Public Property HotFontUnderline As Boolean
        Public Property HotTrackingStyle As eHotTrackingStyle
        ''' <summary>
        ''' Keys that raise ItemClick for this item while its manager's form is active.
        ''' </summary>
        Public ReadOnly Property Shortcuts As New ShortcutsCollection()

        Friend Overrides Function NewCopy() As BaseItem
            Dim objCopy As New ButtonItem()
            objCopy.m_blnChecked = m_blnChecked
            objCopy.ImageIndex = ImageIndex
            objCopy.DisabledImageIndex = DisabledImageIndex
            objCopy.ButtonStyle = ButtonStyle
            objCopy.ForeColor = ForeColor
            objCopy.HotFontUnderline = HotFontUnderline
            objCopy.HotTrackingStyle = HotTrackingStyle
            For Each eKey As eShortcut In Shortcuts
                objCopy.Shortcuts.Add(eKey)
            Next
            Return objCopy
        End Function
        Friend Overrides Function CreateView(ByVal kind As HostKind) As ToolStripItem
            If kind = HostKind.Menu Then Return New ToolStripMenuItem()
            If SubItems.Count > 0 Then Return New ToolStripDropDownButton()
            Dim objButton As New ToolStripButton()
            If kind = HostKind.TaskList Then
                objButton.TextAlign = ContentAlignment.MiddleLeft
                objButton.ImageAlign = ContentAlignment.MiddleLeft
                objButton.TextImageRelation = TextImageRelation.ImageBeforeText
                AddHandler objButton.MouseEnter, AddressOf View_MouseHover
                AddHandler objButton.MouseLeave, AddressOf View_MouseHover
            End If
            Return objButton
        End Function
        Friend Overrides Sub ApplyView()
            MyBase.ApplyView()
            If m_objView Is Nothing Then Return
            Dim objMenuItem As ToolStripMenuItem = TryCast(m_objView, ToolStripMenuItem)
            Dim objButton As ToolStripButton = TryCast(m_objView, ToolStripButton)
            If objMenuItem IsNot Nothing Then objMenuItem.Checked = m_blnChecked
            If objButton IsNot Nothing Then objButton.Checked = m_blnChecked
            m_objView.Image = FindImage()
            If Not ForeColor.IsEmpty Then m_objView.ForeColor = ForeColor
            Dim strKeys As String = Shortcuts.FirstText()
            If objMenuItem IsNot Nothing Then
                objMenuItem.ShortcutKeyDisplayString = strKeys
                Return
            End If
            Dim blnText As Boolean = m_eKind = HostKind.TaskList OrElse ButtonStyle = eButtonStyle.ImageAndText OrElse m_objView.Image Is Nothing
            m_objView.DisplayStyle = If(blnText, ToolStripItemDisplayStyle.ImageAndText, ToolStripItemDisplayStyle.Image)
            Dim objManager As DotNetBarManager = Manager
            If strKeys <> "" AndAlso objManager IsNot Nothing AndAlso objManager.ShowShortcutKeysInToolTips Then
                m_objView.ToolTipText = If(Tooltip = "", strKeys, Tooltip & " (" & strKeys & ")")
            End If
        End Sub
        ''' <summary>
        ''' The image from the manager's lists: the large list on a bar set to large images, the
        ''' disabled image while disabled if one is given.
        ''' </summary>
        Private Function FindImage() As Image
            Dim objManager As DotNetBarManager = Manager
            If objManager Is Nothing Then Return Nothing
            Dim objList As ImageList = objManager.Images
            Dim objBar As Bar = ContainerBar
            If m_eKind <> HostKind.Menu AndAlso objBar IsNot Nothing AndAlso objBar.ImageSize = eBarImageSize.Large AndAlso objManager.ImagesLarge IsNot Nothing Then
                objList = objManager.ImagesLarge
            End If
            Dim intIndex As Integer = If(Not Enabled AndAlso DisabledImageIndex >= 0, DisabledImageIndex, ImageIndex)
            If objList Is Nothing OrElse intIndex < 0 OrElse intIndex >= objList.Images.Count Then Return Nothing
            Return objList.Images(intIndex)
        End Function
        ''' <summary>
        ''' Task-list links underline while the mouse is over them.
        ''' </summary>
        Private Sub View_MouseHover(ByVal sender As Object, ByVal e As EventArgs)
            If Not HotFontUnderline OrElse m_objView Is Nothing Then Return
            m_objView.Font = New Font(m_objView.Font, If(m_objView.Selected, FontStyle.Underline, FontStyle.Regular))
        End Sub
    End Class

    ''' <summary>
    ''' Static text: a status label on a status bar (SingleLine gives it a border, Stretch makes it
    ''' take the spare width), a plain label elsewhere. A Width above 0 fixes its width.
    ''' </summary>
    Public Class LabelItem : Inherits BaseItem
        Public Sub New(ByVal name As String)
            Me.Name = name
        End Sub
        Public Property BackColor As System.Drawing.Color
        Public Property BorderType As eBorderType
        Public Property SingleLineColor As System.Drawing.Color
        Public Property TextAlignment As System.Drawing.StringAlignment
        Public Property Width As Integer

        Friend Overrides Function NewCopy() As BaseItem
            Dim objCopy As New LabelItem(Name)
            objCopy.BackColor = BackColor
            objCopy.BorderType = BorderType
            objCopy.SingleLineColor = SingleLineColor
            objCopy.TextAlignment = TextAlignment
            objCopy.Width = Width
            Return objCopy
        End Function
        Friend Overrides Function CreateView(ByVal kind As HostKind) As ToolStripItem
            If kind = HostKind.Status Then Return New ToolStripStatusLabel()
            Return New ToolStripLabel()
        End Function
        Friend Overrides Sub ApplyView()
            MyBase.ApplyView()
            If m_objView Is Nothing Then Return
            Select Case TextAlignment
                Case StringAlignment.Center : m_objView.TextAlign = ContentAlignment.MiddleCenter
                Case StringAlignment.Far : m_objView.TextAlign = ContentAlignment.MiddleRight
                Case Else : m_objView.TextAlign = ContentAlignment.MiddleLeft
            End Select
            If Not BackColor.IsEmpty Then m_objView.BackColor = BackColor
            m_objView.AutoSize = Width <= 0
            If Width > 0 Then m_objView.Width = Width
            Dim objStatus As ToolStripStatusLabel = TryCast(m_objView, ToolStripStatusLabel)
            If objStatus Is Nothing Then Return
            objStatus.Spring = Stretch
            objStatus.BorderSides = If(BorderType = eBorderType.SingleLine, ToolStripStatusLabelBorderSides.All, ToolStripStatusLabelBorderSides.None)
            objStatus.BorderStyle = Border3DStyle.Flat
        End Sub
    End Class

    ''' <summary>
    ''' A combo box on a toolbar. ComboBoxEx is the live ComboBox; a selection change or Enter in
    ''' it raises ItemClick. Text is the item's caption and does not touch the combo's text.
    ''' </summary>
    Public Class ComboBoxItem : Inherits BaseItem
        Private ReadOnly m_objCombo As New ToolStripComboBox()
        Public Sub New(ByVal name As String)
            Me.Name = name
            ' Mono's ToolStripControlHost finalizer disposes the hosted control on the finalizer thread,
            ' which ends the program with an unhandled exception when it exits. The strip that shows
            ' the host disposes it.
            GC.SuppressFinalize(m_objCombo)
            AddHandler m_objCombo.SelectedIndexChanged, AddressOf Combo_Changed
            AddHandler m_objCombo.KeyDown, AddressOf Combo_KeyDown
        End Sub
        ''' <summary>
        ''' The combo's width in pixels, applied when a bar shows the item.
        ''' </summary>
        Public Property ComboWidth As Integer = 100
        Public ReadOnly Property ComboBoxEx As System.Windows.Forms.ComboBox
            Get
                Return m_objCombo.ComboBox
            End Get
        End Property
        Friend Overrides Function NewCopy() As BaseItem
            Dim objCopy As New ComboBoxItem(Name)
            objCopy.ComboWidth = ComboWidth
            Return objCopy
        End Function
        Friend Overrides Function CreateView(ByVal kind As HostKind) As ToolStripItem
            m_objCombo.Width = ComboWidth
            Return m_objCombo
        End Function
        Private Sub Combo_Changed(ByVal sender As Object, ByVal e As EventArgs)
            RaiseItemClick()
        End Sub
        Private Sub Combo_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs)
            If e.KeyCode <> Keys.Enter Then Return
            e.SuppressKeyPress = True
            RaiseItemClick()
        End Sub
    End Class

    ''' <summary>
    ''' A progress bar. Values outside Minimum..Maximum are held at the nearer end, so a reset to 0
    ''' with Minimum 1 shows an empty bar.
    ''' </summary>
    Public Class ProgressBarItem : Inherits BaseItem
        Private ReadOnly m_objProgress As New ToolStripProgressBar()
        Public Sub New(ByVal name As String)
            Me.Name = name
            GC.SuppressFinalize(m_objProgress) ' as in ComboBoxItem
        End Sub
        ''' <summary>
        ''' The size in pixels, applied when a bar shows the item.
        ''' </summary>
        Public Property Width As Integer = 100
        Public Property Height As Integer = 16
        Public Property Minimum As Integer
            Get
                Return m_objProgress.Minimum
            End Get
            Set(ByVal value As Integer)
                m_objProgress.Minimum = value
            End Set
        End Property
        Public Property Maximum As Integer
            Get
                Return m_objProgress.Maximum
            End Get
            Set(ByVal value As Integer)
                m_objProgress.Maximum = value
            End Set
        End Property
        Public Property Value As Integer
            Get
                Return m_objProgress.Value
            End Get
            Set(ByVal value As Integer)
                m_objProgress.Value = Math.Max(m_objProgress.Minimum, Math.Min(m_objProgress.Maximum, value))
            End Set
        End Property
        Friend Overrides Function NewCopy() As BaseItem
            Dim objCopy As New ProgressBarItem(Name)
            objCopy.Width = Width
            objCopy.Height = Height
            objCopy.Minimum = Minimum
            objCopy.Maximum = Maximum
            objCopy.Value = Value
            Return objCopy
        End Function
        Friend Overrides Function CreateView(ByVal kind As HostKind) As ToolStripItem
            m_objProgress.Size = New Size(Width, Height)
            Return m_objProgress
        End Function
    End Class

    ''' <summary>
    ''' Created by the options dialog's designer and never shown.
    ''' </summary>
    Public Class TabItem : Inherits System.ComponentModel.Component
        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        Public Property Name As String
        Public Property Text As String
    End Class

    ''' <summary>
    ''' A bar: a control that hosts one live strip, rebuilt whenever its items, dock side or image
    ''' size change. MenuBar gives a MenuStrip, LayoutType TaskList a vertical ToolStrip under a
    ''' caption, DockSide Bottom a StatusStrip, anything else a ToolStrip. Once it is in a manager's
    ''' Bars and has a DockSide it sits in that side's DockSite, ordered there by DockLine.
    ''' </summary>
    Public Class Bar : Inherits System.Windows.Forms.Control
        Friend m_objManager As DotNetBarManager
        Private m_objStrip As ToolStrip
        Private m_lblCaption As Label
        Private m_eKind As HostKind
        Private m_eDockSide As eDockSide = eDockSide.None
        Private m_eImageSize As eBarImageSize

        Public Sub New(ByVal text As String)
            Me.Name = text
            Me.Text = text
            Items = New SubItemsCollection(Me)
        End Sub
        Public ReadOnly Property Items As SubItemsCollection
        Public Property DockSide As eDockSide
            Get
                Return m_eDockSide
            End Get
            Set(ByVal value As eDockSide)
                m_eDockSide = value
                Rebuild()
            End Set
        End Property
        ''' <summary>
        ''' Large switches the bar to the manager's ImagesLarge; it may change at run time.
        ''' </summary>
        Public Property ImageSize As eBarImageSize
            Get
                Return m_eImageSize
            End Get
            Set(ByVal value As eBarImageSize)
                m_eImageSize = value
                Rebuild()
            End Set
        End Property
        ' Read on each rebuild (the program sets them before docking or before adding items).
        Public Property MenuBar As Boolean
        Public Property LayoutType As eLayoutType
        Public Property DockLine As Integer
        ' Customising, floating and auto-hide are never switched on by the program; these flags
        ' are kept only as settings.
        Public Property Stretch As Boolean
        Public Property CanCustomize As Boolean
        Public Property CustomBar As Boolean
        Public Property WrapItemsDock As Boolean
        Public Property WrapItemsFloat As Boolean
        Public Property DisplayMoreItemsOnMenu As Boolean
        Public Property CanHide As Boolean
        Public Property CanUndock As Boolean
        Public Property CanDockTop As Boolean
        Public Property CanDockBottom As Boolean
        Public Property CanDockLeft As Boolean
        Public Property CanDockRight As Boolean
        Public Property CanAutoHide As Boolean
        Public Property AutoHideVisible As Boolean
        Public Property GrabHandleStyle As eGrabHandleStyle
        Public Property ItemSpacing As Integer
        Public Property LockDockPosition As Boolean
        Public Property EqualButtonSize As Boolean
        Public Property Style As eDotNetBarStyle
        Public Property DockedBorderStyle As eBorderType

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If m_lblCaption IsNot Nothing Then m_lblCaption.Text = Text
        End Sub
        ''' <summary>
        ''' Makes the strip for the bar's kind (anew only when the kind changed), refills it with
        ''' the items' views and resizes the bar and its dock site. Does nothing until the bar is
        ''' in a manager and docked.
        ''' </summary>
        Friend Sub Rebuild()
            If m_objManager Is Nothing OrElse m_eDockSide = eDockSide.None Then Return
            Dim eKind As HostKind = HostKind.Toolbar
            If MenuBar Then
                eKind = HostKind.Menu
            ElseIf LayoutType = eLayoutType.TaskList Then
                eKind = HostKind.TaskList
            ElseIf m_eDockSide = eDockSide.Bottom Then
                eKind = HostKind.Status
            End If
            If m_objStrip Is Nothing OrElse eKind <> m_eKind Then MakeStrip(eKind)
            Dim intImage As Integer = 16
            If m_eImageSize = eBarImageSize.Large Then intImage = If(m_objManager.ImagesLarge Is Nothing, 24, m_objManager.ImagesLarge.ImageSize.Height)
            m_objStrip.SuspendLayout()
            m_objStrip.ImageScalingSize = New Size(intImage, intImage)
            Items.ShowOn(m_objStrip.Items, eKind)
            m_objStrip.ResumeLayout(True)
            Dim objSite As DockSite = m_objManager.DockSiteFor(m_eDockSide)
            If objSite Is Nothing Then Return
            If m_eDockSide = eDockSide.Top OrElse m_eDockSide = eDockSide.Bottom Then
                Dock = DockStyle.Top
                ' Mono's PreferredSize lags behind a change of image size, so the tallest item
                ' counts too.
                Dim intHeight As Integer = m_objStrip.PreferredSize.Height
                For Each objView As ToolStripItem In m_objStrip.Items
                    intHeight = Math.Max(intHeight, objView.GetPreferredSize(Size.Empty).Height + objView.Margin.Vertical + m_objStrip.Padding.Vertical)
                Next
                Height = intHeight
            Else
                Dock = If(m_eDockSide = eDockSide.Left, DockStyle.Left, DockStyle.Right)
                Width = m_objStrip.PreferredSize.Width + 12
            End If
            If Parent IsNot objSite Then objSite.Controls.Add(Me)
            objSite.Arrange()
        End Sub
        Private Sub MakeStrip(ByVal eKind As HostKind)
            If m_objStrip IsNot Nothing Then
                m_objStrip.Items.Clear()
                Controls.Remove(m_objStrip)
                m_objStrip.Dispose()
            End If
            Select Case eKind
                Case HostKind.Menu
                    m_objStrip = New MenuStrip()
                    If m_objManager.ParentForm IsNot Nothing Then m_objManager.ParentForm.MainMenuStrip = DirectCast(m_objStrip, MenuStrip)
                Case HostKind.Status
                    m_objStrip = New StatusStrip()
                    m_objStrip.ShowItemToolTips = True
                Case Else
                    m_objStrip = New ToolStrip()
            End Select
            m_objStrip.GripStyle = ToolStripGripStyle.Hidden
            m_objStrip.Dock = DockStyle.Fill
            Controls.Add(m_objStrip)
            If eKind = HostKind.TaskList Then
                m_objStrip.LayoutStyle = ToolStripLayoutStyle.VerticalStackWithOverflow
                m_lblCaption = New Label With {.Text = Text, .Dock = DockStyle.Top, .Height = 22, .TextAlign = ContentAlignment.MiddleLeft,
                                               .Font = New Font(Font, FontStyle.Bold), .BackColor = SystemColors.ActiveCaption, .ForeColor = SystemColors.ActiveCaptionText}
                Controls.Add(m_lblCaption)
                ' The strip, first in z-order, is docked last and fills what the caption leaves.
                m_objStrip.BringToFront()
            End If
            m_eKind = eKind
        End Sub
    End Class

    ''' <summary>
    ''' The area on one side of the form that holds the bars docked there; it grows to fit them.
    ''' </summary>
    Public Class DockSite : Inherits System.Windows.Forms.Panel
        Public Property BackgroundImageAlpha As Byte = 255
        ''' <summary>
        ''' Orders the bars by DockLine (then by the order they were added to the manager) and sizes
        ''' the site to their total height, or width for a side site.
        ''' </summary>
        Friend Sub Arrange()
            Dim colBars As New List(Of Bar)
            For Each objControl As Control In Controls
                If TypeOf objControl Is Bar Then colBars.Add(DirectCast(objControl, Bar))
            Next
            colBars.Sort(Function(a, b) If(a.DockLine <> b.DockLine, a.DockLine.CompareTo(b.DockLine), a.m_objManager.Bars.IndexOf(a).CompareTo(b.m_objManager.Bars.IndexOf(b))))
            Dim blnSide As Boolean = Dock = DockStyle.Left OrElse Dock = DockStyle.Right
            Dim intTotal As Integer = 0
            ' Docking lays out the last child first, so the first line must be the last child.
            For intIndex As Integer = 0 To colBars.Count - 1
                Controls.SetChildIndex(colBars(intIndex), colBars.Count - 1 - intIndex)
                intTotal += If(blnSide, colBars(intIndex).Width, colBars(intIndex).Height)
            Next
            If blnSide Then Width = intTotal Else Height = intTotal
        End Sub
    End Class

    Public Class BarsCollection
        Inherits System.Collections.CollectionBase
        Private ReadOnly m_objManager As DotNetBarManager
        Friend Sub New(ByVal manager As DotNetBarManager)
            m_objManager = manager
        End Sub
        Public Function Add(ByVal bar As Bar) As Integer
            Return List.Add(bar)
        End Function
        Default Public ReadOnly Property Item(ByVal index As Integer) As Bar
            Get
                Return DirectCast(List(index), Bar)
            End Get
        End Property
        ''' <summary>
        ''' The bar with that Name (the text it was created with), or Nothing.
        ''' </summary>
        Default Public ReadOnly Property Item(ByVal name As String) As Bar
            Get
                For Each objBar As Bar In List
                    If objBar.Name = name Then Return objBar
                Next
                Return Nothing
            End Get
        End Property
        Friend Function IndexOf(ByVal bar As Bar) As Integer
            Return List.IndexOf(bar)
        End Function
        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            Dim objBar As Bar = DirectCast(value, Bar)
            objBar.m_objManager = m_objManager
            objBar.Rebuild()
        End Sub
    End Class

    ''' <summary>
    ''' Owns the bars of one form, the registered item copies (Items), the image lists and the
    ''' dock sites. It raises ItemClick for every item, and watches the keys pressed in ParentForm
    ''' for item shortcuts.
    ''' </summary>
    Public Class DotNetBarManager : Inherits System.ComponentModel.Component
        Private m_objParentForm As Form
        Private m_objFilter As ShortcutFilter

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            Bars = New BarsCollection(Me)
            Items = New SubItemsCollection(Me)
            If container IsNot Nothing Then container.Add(Me)
        End Sub
        ''' <summary>
        ''' Raised for a click, a menu or drop-down opening, an item shortcut or a zoom combo change;
        ''' the sender is the BaseItem concerned.
        ''' </summary>
        Public Event ItemClick As EventHandler
        Public ReadOnly Property Bars As BarsCollection
        ''' <summary>
        ''' The item copies registered by the program; Items(name) finds one by Name.
        ''' </summary>
        Public ReadOnly Property Items As SubItemsCollection
        ''' <summary>
        ''' With fullSearch, the first item of that Name in the bars (sub-items included), else in
        ''' Items; without it, only the top level of Items is searched.
        ''' </summary>
        Public Function GetItem(ByVal name As String, ByVal fullSearch As Boolean) As BaseItem
            If Not fullSearch Then Return Items(name)
            Return AllItems().Find(Function(objItem) objItem.Name = name)
        End Function
        ''' <summary>
        ''' Shortcut keys that still reach the focused control after they raised ItemClick for an
        ''' item that uses them (Ctrl+C in a text box, for example).
        ''' </summary>
        Public ReadOnly Property AutoDispatchShortcuts As New ShortcutsCollection()
        Public Property Style As eDotNetBarStyle
        ''' <summary>
        ''' The item images (read whenever a bar shows its items); ImagesLarge serves bars set to
        ''' large images.
        ''' </summary>
        Public Property Images As System.Windows.Forms.ImageList
        Public Property ImagesLarge As System.Windows.Forms.ImageList
        Public Property ShowResetButton As Boolean
        Public Property AllowUserBarCustomize As Boolean
        Public Property AlwaysShowFullMenus As Boolean
        ''' <summary>
        ''' Appends an item's shortcut to its toolbar tooltip.
        ''' </summary>
        Public Property ShowShortcutKeysInToolTips As Boolean
        Public Property ShowCustomizeContextMenu As Boolean
        Public Property TopDockSite As DockSite
        Public Property BottomDockSite As DockSite
        Public Property LeftDockSite As DockSite
        Public Property RightDockSite As DockSite
        Public Property DefinitionName As String
        ''' <summary>
        ''' The form whose key presses are checked against the item shortcuts.
        ''' </summary>
        Public Property ParentForm As System.Windows.Forms.Form
            Get
                Return m_objParentForm
            End Get
            Set(ByVal value As System.Windows.Forms.Form)
                m_objParentForm = value
                If m_objFilter Is Nothing Then
                    m_objFilter = New ShortcutFilter(Me)
                    Application.AddMessageFilter(m_objFilter)
                End If
            End Set
        End Property

        Protected Overrides Sub Dispose(ByVal disposing As Boolean)
            If m_objFilter IsNot Nothing Then
                Application.RemoveMessageFilter(m_objFilter)
                m_objFilter = Nothing
            End If
            MyBase.Dispose(disposing)
        End Sub
        Friend Sub OnItemClick(ByVal item As BaseItem)
            RaiseEvent ItemClick(item, EventArgs.Empty)
        End Sub
        ''' <summary>
        ''' Every item under the manager: the bars' items first (in bar order, sub-items after their
        ''' parent), then the registered copies.
        ''' </summary>
        Friend Function AllItems() As List(Of BaseItem)
            Dim colAll As New List(Of BaseItem)
            For Each objBar As Bar In Bars
                objBar.Items.CollectInto(colAll)
            Next
            Items.CollectInto(colAll)
            Return colAll
        End Function
        Friend Function DockSiteFor(ByVal side As eDockSide) As DockSite
            Select Case side
                Case eDockSide.Top : Return TopDockSite
                Case eDockSide.Bottom : Return BottomDockSite
                Case eDockSide.Left : Return LeftDockSite
                Case eDockSide.Right : Return RightDockSite
            End Select
            Return Nothing
        End Function
        ''' <summary>
        ''' Raises ItemClick once for the first enabled ButtonItem that has the key as a shortcut.
        ''' Returns True when the key is used up, False when it should still reach the control.
        ''' </summary>
        Friend Function ProcessShortcut(ByVal keyData As Keys) As Boolean
            For Each objItem As BaseItem In AllItems()
                Dim objButton As ButtonItem = TryCast(objItem, ButtonItem)
                If objButton IsNot Nothing AndAlso objButton.Enabled AndAlso objButton.Shortcuts.Contains(keyData) Then
                    OnItemClick(objButton)
                    Return Not AutoDispatchShortcuts.Contains(keyData)
                End If
            Next
            Return False
        End Function

        ''' <summary>
        ''' Sees each key press before the focused control does and hands those pressed in the
        ''' manager's form to ProcessShortcut.
        ''' </summary>
        Private Class ShortcutFilter
            Implements IMessageFilter
            Private Const WM_KEYDOWN As Integer = &H100
            Private Const WM_SYSKEYDOWN As Integer = &H104
            Private ReadOnly m_objManager As DotNetBarManager
            Public Sub New(ByVal manager As DotNetBarManager)
                m_objManager = manager
            End Sub
            Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements IMessageFilter.PreFilterMessage
                If m.Msg <> WM_KEYDOWN AndAlso m.Msg <> WM_SYSKEYDOWN Then Return False
                Dim objForm As Form = m_objManager.ParentForm
                Dim objControl As Control = Control.FromChildHandle(m.HWnd)
                If objForm Is Nothing OrElse objControl Is Nothing OrElse objControl.FindForm() IsNot objForm Then Return False
                Dim keyData As Keys = CType(CInt(m.WParam.ToInt64() And &HFFFF), Keys) Or Control.ModifierKeys
                Return m_objManager.ProcessShortcut(keyData)
            End Function
        End Class
    End Class
End Namespace
