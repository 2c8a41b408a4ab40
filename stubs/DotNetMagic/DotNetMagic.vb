Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Imports System.ComponentModel

' Stand-in for Crownwood.DotNetMagic (tab control and wizard dialog), built on standard Windows
' Forms. It holds only the members the program calls: the worksheet tabs of the main window and
' the base of the worksheet wizard.

Namespace Global.Crownwood.DotNetMagic.Common
    ''' <summary>
    ''' Drawing style of the tab control. The program only sets IDE; the stand-in draws one style.
    ''' </summary>
    Public Enum VisualStyle
        IDE
        Plain
    End Enum
End Namespace

Namespace Global.Crownwood.DotNetMagic.Controls
    ''' <summary>
    ''' Three-state switch for the wizard buttons. Default leaves the choice to the wizard control
    ''' (see WizardControl.UpdateButtons).
    ''' </summary>
    Public Enum Status
        [Default]
        Yes
        No
    End Enum

#Region " Tabs "

    ''' <summary>
    ''' A worksheet tab. Title is the caption on the tab; Selected = True selects it in its tab
    ''' control.
    ''' </summary>
    Public Class TabPage : Inherits System.Windows.Forms.TabPage
        Public Property Title As String
            Get
                Return Me.Text
            End Get
            Set(ByVal value As String)
                Me.Text = value
                Me.ToolTipText = value
            End Set
        End Property

        Public Property Selected As Boolean
            Get
                Dim objOwner As TabControl = TryCast(Me.Parent, TabControl)
                Return objOwner IsNot Nothing AndAlso objOwner.SelectedTab Is Me
            End Get
            Set(ByVal value As Boolean)
                Dim objOwner As TabControl = TryCast(Me.Parent, TabControl)
                If value AndAlso objOwner IsNot Nothing Then objOwner.SelectedTab = Me
            End Set
        End Property
    End Class

    ''' <summary>
    ''' Typed view of the tab control's pages. Add and Remove go through the owner so that the
    ''' selection stays valid and SelectionChanged is raised.
    ''' </summary>
    Public Class TabPageCollection
        Implements IEnumerable
        Private ReadOnly m_objOwner As TabControl

        Friend Sub New(ByVal owner As TabControl)
            m_objOwner = owner
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return m_objOwner.BasePages.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Integer) As TabPage
            Get
                Return DirectCast(m_objOwner.BasePages(index), TabPage)
            End Get
        End Property

        Public Function Add(ByVal page As TabPage) As TabPage
            m_objOwner.AddPage(page)
            Return page
        End Function

        Public Sub Remove(ByVal page As TabPage)
            m_objOwner.RemovePage(page)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_objOwner.BasePages.GetEnumerator()
        End Function
    End Class

    Public Delegate Sub SelectTabHandler(ByVal sender As TabControl, ByVal oldPage As TabPage, ByVal newPage As TabPage)

    ''' <summary>
    ''' Tab strip of the main window. With ShowClose the selected tab carries a close cross; a
    ''' click on it raises ClosePressed and leaves removing the page to the handler.
    ''' SelectionChanged is raised after every change of the selected page, however it was made.
    ''' </summary>
    Public Class TabControl : Inherits System.Windows.Forms.TabControl
        Public Event ClosePressed As EventHandler
        Public Event SelectionChanged As SelectTabHandler

        Private Const CloseSize As Integer = 8
        Private ReadOnly m_colPages As Crownwood.DotNetMagic.Controls.TabPageCollection
        ''' <summary>The page last reported as selected, passed as oldPage on the next change.</summary>
        Private m_objReportedPage As TabPage
        ''' <summary>Above zero while Add or Remove rearranges pages, so only the end result is reported.</summary>
        Private m_intSuspend As Integer
        Private m_blnShowClose As Boolean
        ''' <summary>
        ''' Set when a mouse press selected another tab, so the click that ends that press only
        ''' selects and does not count as a click on the new tab's cross.
        ''' </summary>
        Private m_blnSelectedByPress As Boolean

        Public Sub New()
            MyBase.New()
            m_colPages = New Crownwood.DotNetMagic.Controls.TabPageCollection(Me)
        End Sub

        ' Qualified on purpose: the base class has a nested TabControl.TabPageCollection.
        Public Shadows ReadOnly Property TabPages As Crownwood.DotNetMagic.Controls.TabPageCollection
            Get
                Return m_colPages
            End Get
        End Property

        Friend ReadOnly Property BasePages As System.Windows.Forms.TabControl.TabPageCollection
            Get
                Return MyBase.TabPages
            End Get
        End Property

        Public Shadows Property SelectedTab As TabPage
            Get
                Return TryCast(MyBase.SelectedTab, TabPage)
            End Get
            Set(ByVal value As TabPage)
                MyBase.SelectedTab = value
                ReportSelection()
            End Set
        End Property

        Public Shadows Property SelectedIndex As Integer
            Get
                Return MyBase.SelectedIndex
            End Get
            Set(ByVal value As Integer)
                MyBase.SelectedIndex = value
                ReportSelection()
            End Set
        End Property

        Public Property ShowClose As Boolean
            Get
                Return m_blnShowClose
            End Get
            Set(ByVal value As Boolean)
                m_blnShowClose = value
                ' Owner drawing makes room for the cross and draws it.
                Me.DrawMode = If(value, System.Windows.Forms.TabDrawMode.OwnerDrawFixed, System.Windows.Forms.TabDrawMode.Normal)
                Me.Padding = If(value, New Point(CloseSize + 8, 3), New Point(6, 3))
                Me.Invalidate()
            End Set
        End Property

        Public Property TextTips As Boolean
            Get
                Return Me.ShowToolTips
            End Get
            Set(ByVal value As Boolean)
                Me.ShowToolTips = value
            End Set
        End Property

        ''' <summary>True puts the tabs above the pages, False below them.</summary>
        Public Property PositionTop As Boolean
            Get
                Return Me.Alignment <> System.Windows.Forms.TabAlignment.Bottom
            End Get
            Set(ByVal value As Boolean)
                Me.Alignment = If(value, System.Windows.Forms.TabAlignment.Top, System.Windows.Forms.TabAlignment.Bottom)
            End Set
        End Property

        ''' <summary>Kept for the designer; the stand-in draws one style.</summary>
        Public Property OfficeDockSides As Boolean
        Public Property Style As Crownwood.DotNetMagic.Common.VisualStyle

        Friend Sub AddPage(ByVal page As TabPage)
            m_intSuspend += 1
            Try
                MyBase.TabPages.Add(page)
                If MyBase.SelectedIndex < 0 Then MyBase.SelectedIndex = 0
            Finally
                m_intSuspend -= 1
            End Try
            ReportSelection()
        End Sub

        ''' <summary>
        ''' Removing the selected page first selects the page before it (or the next one when it
        ''' is the first), so SelectedIndex stays valid while pages remain.
        ''' </summary>
        Friend Sub RemovePage(ByVal page As TabPage)
            m_intSuspend += 1
            Try
                Dim intIndex As Integer = MyBase.TabPages.IndexOf(page)
                Dim objTarget As System.Windows.Forms.TabPage = MyBase.SelectedTab
                If intIndex >= 0 AndAlso objTarget Is page Then
                    objTarget = Nothing
                    If MyBase.TabPages.Count > 1 Then
                        objTarget = MyBase.TabPages(If(intIndex > 0, intIndex - 1, 1))
                        MyBase.SelectedTab = objTarget
                    End If
                End If
                MyBase.TabPages.Remove(page)
                ' Set again, since indexes shift when a page before the selection goes.
                If objTarget IsNot Nothing Then MyBase.SelectedTab = objTarget
            Finally
                m_intSuspend -= 1
            End Try
            ReportSelection()
        End Sub

        ''' <summary>
        ''' Raises SelectionChanged when the selected page differs from the one last reported.
        ''' Every path that can move the selection ends here, so each change is reported once.
        ''' </summary>
        Private Sub ReportSelection()
            If m_intSuspend > 0 Then Exit Sub
            Dim objNew As TabPage = Me.SelectedTab
            If objNew Is m_objReportedPage Then Exit Sub
            Dim objOld As TabPage = m_objReportedPage
            m_objReportedPage = objNew
            RaiseEvent SelectionChanged(Me, objOld, objNew)
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            If (System.Windows.Forms.Control.MouseButtons And System.Windows.Forms.MouseButtons.Left) <> 0 Then m_blnSelectedByPress = True
            MyBase.OnSelectedIndexChanged(e)
            ReportSelection()
        End Sub

        Private Function GetCloseRectangle(ByVal rctTab As Rectangle) As Rectangle
            Return New Rectangle(rctTab.Right - CloseSize - 6, rctTab.Top + (rctTab.Height - CloseSize) \ 2, CloseSize, CloseSize)
        End Function

        Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)
            MyBase.OnDrawItem(e)
            If e.Index < 0 OrElse e.Index >= MyBase.TabPages.Count Then Exit Sub
            Dim blnSelected As Boolean = (e.Index = MyBase.SelectedIndex)
            Dim rctTab As Rectangle = e.Bounds
            Using objBack As New SolidBrush(If(blnSelected, SystemColors.Window, SystemColors.Control))
                e.Graphics.FillRectangle(objBack, rctTab)
            End Using
            e.Graphics.DrawRectangle(SystemPens.ControlDark, rctTab.Left, rctTab.Top, rctTab.Width - 1, rctTab.Height - 1)
            Dim rctText As New Rectangle(rctTab.Left + 2, rctTab.Top, rctTab.Width - CloseSize - 10, rctTab.Height)
            System.Windows.Forms.TextRenderer.DrawText(e.Graphics, MyBase.TabPages(e.Index).Text, Me.Font, rctText, SystemColors.ControlText,
                System.Windows.Forms.TextFormatFlags.HorizontalCenter Or System.Windows.Forms.TextFormatFlags.VerticalCenter Or System.Windows.Forms.TextFormatFlags.EndEllipsis)
            If blnSelected Then
                Dim rctClose As Rectangle = GetCloseRectangle(rctTab)
                Using objPen As New Pen(SystemColors.ControlText, 2)
                    e.Graphics.DrawLine(objPen, rctClose.Left, rctClose.Top, rctClose.Right, rctClose.Bottom)
                    e.Graphics.DrawLine(objPen, rctClose.Left, rctClose.Bottom, rctClose.Right, rctClose.Top)
                End Using
            End If
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As System.Windows.Forms.MouseEventArgs)
            MyBase.OnMouseClick(e)
            Dim blnSelectedByPress As Boolean = m_blnSelectedByPress
            m_blnSelectedByPress = False
            If blnSelectedByPress OrElse Not m_blnShowClose OrElse e.Button <> System.Windows.Forms.MouseButtons.Left OrElse MyBase.SelectedIndex < 0 Then Exit Sub
            Dim rctClose As Rectangle = GetCloseRectangle(Me.GetTabRect(MyBase.SelectedIndex))
            rctClose.Inflate(3, 3)
            If rctClose.Contains(e.Location) Then RaiseEvent ClosePressed(Me, EventArgs.Empty)
        End Sub
    End Class

#End Region

#Region " Wizard "

    ''' <summary>
    ''' One wizard page. SubTitle is shown in the wizard header under WizardControl.Title; the
    ''' other caption and colour properties are kept for the designer only.
    ''' </summary>
    Public Class WizardPage : Inherits System.Windows.Forms.Panel
        Public Property Title As String
        Public Property Selected As Boolean
        Public Property CaptionTitle As String
        Public Property SubTitle As String
        Public Property FullPage As Boolean
        Public Property InactiveBackColor As System.Drawing.Color
        Public Property InactiveTextBackColor As System.Drawing.Color
        Public Property InactiveTextColor As System.Drawing.Color
        Public Property SelectBackColor As System.Drawing.Color
        Public Property SelectTextBackColor As System.Drawing.Color
        Public Property SelectTextColor As System.Drawing.Color
        Public Property ToolTip As String
    End Class

    ''' <summary>
    ''' The wizard's pages in order; an index is a page's position in AddRange.
    ''' </summary>
    Public Class WizardPageCollection
        Inherits System.Collections.CollectionBase
        Private ReadOnly m_objOwner As WizardControl

        Friend Sub New(ByVal owner As WizardControl)
            m_objOwner = owner
        End Sub

        Public Sub AddRange(ByVal pages As WizardPage())
            For Each objPage As WizardPage In pages
                Me.List.Add(objPage)
            Next
            m_objOwner.PagesAdded(pages)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As WizardPage
            Get
                Return DirectCast(Me.List(index), WizardPage)
            End Get
        End Property
    End Class

    Friend Delegate Sub WizardPageHandler(ByVal wp As WizardPage, ByVal wc As WizardControl)

    ''' <summary>
    ''' Header (Title, the page's SubTitle, Picture), page area and a trailer with Back, Next,
    ''' Finish and Cancel. The buttons are reported to the hosting WizardDialog through the Friend
    ''' events; Back and Next then move one page unless the dialog cancelled the move.
    ''' </summary>
    Public Class WizardControl : Inherits System.Windows.Forms.UserControl
        Friend Event WizardPageEnter As WizardPageHandler
        Friend Event BackClick As CancelEventHandler
        Friend Event NextClick As CancelEventHandler
        Friend Event FinishClick As EventHandler
        Friend Event CancelClick As EventHandler

        Private ReadOnly m_colPages As WizardPageCollection
        Private ReadOnly m_pnlHeader As New System.Windows.Forms.Panel
        Private ReadOnly m_pnlTrailer As New System.Windows.Forms.Panel
        Private ReadOnly m_pnlPages As New System.Windows.Forms.Panel
        Private ReadOnly m_lblTitle As New System.Windows.Forms.Label
        Private ReadOnly m_lblSubTitle As New System.Windows.Forms.Label
        Private ReadOnly m_picHeader As New System.Windows.Forms.PictureBox
        Private ReadOnly m_btnBack As New System.Windows.Forms.Button
        Private ReadOnly m_btnNext As New System.Windows.Forms.Button
        Private ReadOnly m_btnFinish As New System.Windows.Forms.Button
        Private ReadOnly m_btnCancel As New System.Windows.Forms.Button
        Private m_intSelectedIndex As Integer
        Private m_enuShowFinish As Status
        Private m_enuShowNext As Status
        Private m_enuEnableNext As Status

        Public Sub New()
            MyBase.New()
            m_colPages = New WizardPageCollection(Me)

            m_picHeader.Dock = System.Windows.Forms.DockStyle.Right
            m_picHeader.Width = 64
            m_picHeader.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
            m_lblTitle.Dock = System.Windows.Forms.DockStyle.Top
            m_lblTitle.Height = 26
            m_lblTitle.Padding = New System.Windows.Forms.Padding(12, 8, 0, 0)
            m_lblTitle.Font = New Font(Me.Font, FontStyle.Bold)
            m_lblSubTitle.Dock = System.Windows.Forms.DockStyle.Fill
            m_lblSubTitle.Padding = New System.Windows.Forms.Padding(24, 4, 0, 0)
            m_pnlHeader.Dock = System.Windows.Forms.DockStyle.Top
            m_pnlHeader.Height = 64
            m_pnlHeader.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            m_pnlHeader.BackColor = SystemColors.Window
            m_pnlHeader.Controls.Add(m_lblSubTitle)
            m_pnlHeader.Controls.Add(m_lblTitle)
            m_pnlHeader.Controls.Add(m_picHeader)

            For Each objButton As System.Windows.Forms.Button In New System.Windows.Forms.Button() {m_btnBack, m_btnNext, m_btnFinish, m_btnCancel}
                objButton.Size = New Size(80, 24)
                objButton.Anchor = System.Windows.Forms.AnchorStyles.Right Or System.Windows.Forms.AnchorStyles.Bottom
                m_pnlTrailer.Controls.Add(objButton)
            Next
            m_btnBack.Text = "< &Back"
            m_btnNext.Text = "&Next >"
            m_btnFinish.Text = "&Finish"
            m_btnCancel.Text = "Cancel"
            AddHandler m_btnBack.Click, AddressOf BackButton_Click
            AddHandler m_btnNext.Click, AddressOf NextButton_Click
            AddHandler m_btnFinish.Click, AddressOf FinishButton_Click
            AddHandler m_btnCancel.Click, AddressOf CancelButton_Click
            m_pnlTrailer.Dock = System.Windows.Forms.DockStyle.Bottom
            m_pnlTrailer.Height = 44
            AddHandler m_pnlTrailer.Resize, AddressOf Trailer_Resize

            m_pnlPages.Dock = System.Windows.Forms.DockStyle.Fill
            ' Fill first, so it takes the space the header and trailer leave.
            Me.Controls.Add(m_pnlPages)
            Me.Controls.Add(m_pnlTrailer)
            Me.Controls.Add(m_pnlHeader)
            UpdateButtons()
        End Sub

        Public ReadOnly Property WizardPages As WizardPageCollection
            Get
                Return m_colPages
            End Get
        End Property

        Public ReadOnly Property HeaderPanel As System.Windows.Forms.Panel
            Get
                Return m_pnlHeader
            End Get
        End Property

        Public ReadOnly Property TrailerPanel As System.Windows.Forms.Panel
            Get
                Return m_pnlTrailer
            End Get
        End Property

        Public ReadOnly Property NextButton As System.Windows.Forms.Button
            Get
                Return m_btnNext
            End Get
        End Property

        Public Property Picture As System.Drawing.Image
            Get
                Return m_picHeader.Image
            End Get
            Set(ByVal value As System.Drawing.Image)
                m_picHeader.Image = value
            End Set
        End Property

        Public Property Title As String
            Get
                Return m_lblTitle.Text
            End Get
            Set(ByVal value As String)
                m_lblTitle.Text = value
            End Set
        End Property

        Public Property TitleFont As System.Drawing.Font
            Get
                Return m_lblTitle.Font
            End Get
            Set(ByVal value As System.Drawing.Font)
                m_lblTitle.Font = value
            End Set
        End Property

        Public Property SubTitleFont As System.Drawing.Font
            Get
                Return m_lblSubTitle.Font
            End Get
            Set(ByVal value As System.Drawing.Font)
                m_lblSubTitle.Font = value
            End Set
        End Property

        Public Property ShowFinishButton As Status
            Get
                Return m_enuShowFinish
            End Get
            Set(ByVal value As Status)
                m_enuShowFinish = value
                UpdateButtons()
            End Set
        End Property

        Public Property ShowNextButton As Status
            Get
                Return m_enuShowNext
            End Get
            Set(ByVal value As Status)
                m_enuShowNext = value
                UpdateButtons()
            End Set
        End Property

        Public Property EnableNextButton As Status
            Get
                Return m_enuEnableNext
            End Get
            Set(ByVal value As Status)
                m_enuEnableNext = value
                UpdateButtons()
            End Set
        End Property

        ''' <summary>
        ''' Setting it shows that page, hides the others and calls the dialog's
        ''' OnWizardPageEnter. An index set before the pages exist is kept and shown once they are
        ''' added.
        ''' </summary>
        Public Property SelectedIndex As Integer
            Get
                Return m_intSelectedIndex
            End Get
            Set(ByVal value As Integer)
                m_intSelectedIndex = value
                If value >= 0 AndAlso value < m_colPages.Count Then EnterSelectedPage()
            End Set
        End Property

        Friend Sub PagesAdded(ByVal pages As WizardPage())
            For Each objPage As WizardPage In pages
                objPage.Dock = System.Windows.Forms.DockStyle.Fill
                objPage.Visible = False
                m_pnlPages.Controls.Add(objPage)
            Next
            ShowSelectedPage()
        End Sub

        ''' <summary>
        ''' Shows the selected page, calls the page-enter hook and then refreshes the header and
        ''' the buttons from what the hook set.
        ''' </summary>
        Friend Sub EnterSelectedPage()
            ShowSelectedPage()
            If m_intSelectedIndex < 0 OrElse m_intSelectedIndex >= m_colPages.Count Then Exit Sub
            RaiseEvent WizardPageEnter(m_colPages(m_intSelectedIndex), Me)
            ShowSelectedPage()
        End Sub

        Private Sub ShowSelectedPage()
            For intPage As Integer = 0 To m_colPages.Count - 1
                If intPage <> m_intSelectedIndex Then m_colPages(intPage).Visible = False
            Next
            If m_intSelectedIndex >= 0 AndAlso m_intSelectedIndex < m_colPages.Count Then
                Dim objPage As WizardPage = m_colPages(m_intSelectedIndex)
                objPage.Visible = True
                objPage.BringToFront()
                m_lblSubTitle.Text = objPage.SubTitle
            End If
            UpdateButtons()
        End Sub

        ''' <summary>
        ''' Applies the Status flags. Default means: Next shown and enabled before the last page,
        ''' Finish shown on the last page. The visible buttons are lined up from the right.
        ''' </summary>
        Private Sub UpdateButtons()
            Dim blnLastPage As Boolean = (m_intSelectedIndex >= m_colPages.Count - 1)
            m_btnNext.Visible = StatusIsSet(m_enuShowNext, Not blnLastPage)
            m_btnNext.Enabled = StatusIsSet(m_enuEnableNext, Not blnLastPage)
            m_btnFinish.Visible = StatusIsSet(m_enuShowFinish, blnLastPage)
            m_btnBack.Enabled = (m_intSelectedIndex > 0)
            Trailer_Resize(m_pnlTrailer, EventArgs.Empty)
        End Sub

        Private Shared Function StatusIsSet(ByVal enuStatus As Status, ByVal blnDefault As Boolean) As Boolean
            If enuStatus = Status.Default Then Return blnDefault
            Return enuStatus = Status.Yes
        End Function

        Private Sub Trailer_Resize(ByVal sender As Object, ByVal e As EventArgs)
            Dim intRight As Integer = m_pnlTrailer.ClientSize.Width - 10
            Dim intTop As Integer = (m_pnlTrailer.ClientSize.Height - m_btnCancel.Height) \ 2
            For Each objButton As System.Windows.Forms.Button In New System.Windows.Forms.Button() {m_btnCancel, m_btnFinish, m_btnNext, m_btnBack}
                If objButton.Visible OrElse objButton Is m_btnBack Then
                    objButton.Location = New Point(intRight - objButton.Width, intTop)
                    intRight -= objButton.Width + If(objButton Is m_btnCancel, 12, 4)
                End If
            Next
        End Sub

        ''' <summary>
        ''' Back and Next ask the dialog first; only when it did not cancel does the control move
        ''' one page.
        ''' </summary>
        Private Sub BackButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim objArgs As New CancelEventArgs()
            RaiseEvent BackClick(Me, objArgs)
            If Not objArgs.Cancel AndAlso m_intSelectedIndex > 0 Then Me.SelectedIndex = m_intSelectedIndex - 1
        End Sub

        Private Sub NextButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            Dim objArgs As New CancelEventArgs()
            RaiseEvent NextClick(Me, objArgs)
            If Not objArgs.Cancel AndAlso m_intSelectedIndex < m_colPages.Count - 1 Then Me.SelectedIndex = m_intSelectedIndex + 1
        End Sub

        Private Sub FinishButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent FinishClick(Me, EventArgs.Empty)
        End Sub

        Private Sub CancelButton_Click(ByVal sender As Object, ByVal e As EventArgs)
            RaiseEvent CancelClick(Me, EventArgs.Empty)
        End Sub
    End Class

#End Region

End Namespace

Namespace Global.Crownwood.DotNetMagic.Forms
    ''' <summary>
    ''' Base form of a wizard. The constructor creates the WizardControl and docks it, so a
    ''' subclass's InitializeComponent can set it up at once. Subclasses override the On* hooks.
    ''' </summary>
    Public Class WizardDialog : Inherits System.Windows.Forms.Form
        Public Enum TitleModes
            None
        End Enum

        Private ReadOnly m_objWizardControl As New Crownwood.DotNetMagic.Controls.WizardControl

        Public Sub New()
            MyBase.New()
            m_objWizardControl.Dock = System.Windows.Forms.DockStyle.Fill
            AddHandler m_objWizardControl.WizardPageEnter, AddressOf Me.OnWizardPageEnter
            AddHandler m_objWizardControl.BackClick, AddressOf Me.OnBackClick
            AddHandler m_objWizardControl.NextClick, AddressOf Me.OnNextClick
            AddHandler m_objWizardControl.FinishClick, AddressOf Me.OnFinishClick
            AddHandler m_objWizardControl.CancelClick, AddressOf WizardControl_CancelClick
            Me.Controls.Add(m_objWizardControl)
        End Sub

        Protected ReadOnly Property WizardControl As Crownwood.DotNetMagic.Controls.WizardControl
            Get
                Return m_objWizardControl
            End Get
        End Property

        ''' <summary>Kept for the designer; the form caption is left as the subclass sets it.</summary>
        Public Property TitleMode As TitleModes

        ''' <summary>
        ''' The first page is entered once the form has loaded, after the subclass's Load handlers.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            MyBase.OnLoad(e)
            m_objWizardControl.EnterSelectedPage()
        End Sub

        Protected Overridable Sub OnWizardPageEnter(ByVal wp As Crownwood.DotNetMagic.Controls.WizardPage, ByVal wc As Crownwood.DotNetMagic.Controls.WizardControl)
        End Sub

        ''' <summary>Called before the default move back one page; e.Cancel = True stops that move.</summary>
        Protected Overridable Sub OnBackClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        End Sub

        ''' <summary>Called before the default move on one page; e.Cancel = True stops that move.</summary>
        Protected Overridable Sub OnNextClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        End Sub

        Protected Overridable Sub OnFinishClick(ByVal sender As Object, ByVal e As EventArgs)
            Me.DialogResult = System.Windows.Forms.DialogResult.OK
            Me.Close()
        End Sub

        Private Sub WizardControl_CancelClick(ByVal sender As Object, ByVal e As EventArgs)
            Me.Close()
        End Sub
    End Class
End Namespace
