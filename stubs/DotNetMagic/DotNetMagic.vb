Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Namespace Global.Crownwood.DotNetMagic.Common
    Public Enum VisualStyle
        IDE
        Plain
    End Enum
End Namespace
Namespace Global.Crownwood.DotNetMagic.Controls
    Public Enum Status
        [Default]
        Yes
        No
    End Enum
    Public Class TabPage : Inherits System.Windows.Forms.TabPage
        Public Property Title As String
        Public Property Selected As Boolean
    End Class
    Public Class TabPageCollection
        Inherits System.Collections.CollectionBase
        Public Function Add(ByVal page As TabPage) As TabPage
        End Function
        Public Sub Remove(ByVal page As TabPage)
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As TabPage
            Get
            End Get
        End Property
    End Class
    Public Delegate Sub SelectTabHandler(ByVal sender As TabControl, ByVal oldPage As TabPage, ByVal newPage As TabPage)
    Public Class TabControl : Inherits System.Windows.Forms.TabControl
        Public Event ClosePressed As EventHandler
        Public Event SelectionChanged As SelectTabHandler
        ' Qualified on purpose: the base class has a nested TabControl.TabPageCollection.
        Public Shadows ReadOnly Property TabPages As Crownwood.DotNetMagic.Controls.TabPageCollection
            Get
            End Get
        End Property
        Public Shadows Property SelectedTab As TabPage
        Public Property OfficeDockSides As Boolean
        Public Property PositionTop As Boolean
        Public Property ShowClose As Boolean
        Public Property TextTips As Boolean
        Public Property Style As Crownwood.DotNetMagic.Common.VisualStyle
    End Class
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
    Public Class WizardPageCollection
        Inherits System.Collections.CollectionBase
        Public Sub AddRange(ByVal pages As WizardPage())
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As WizardPage
            Get
            End Get
        End Property
    End Class
    Public Class WizardControl : Inherits System.Windows.Forms.UserControl
        Public ReadOnly Property WizardPages As WizardPageCollection
            Get
            End Get
        End Property
        Public ReadOnly Property HeaderPanel As System.Windows.Forms.Panel
            Get
            End Get
        End Property
        Public ReadOnly Property TrailerPanel As System.Windows.Forms.Panel
            Get
            End Get
        End Property
        Public ReadOnly Property NextButton As System.Windows.Forms.Button
            Get
            End Get
        End Property
        Public Property Picture As System.Drawing.Image
        Public Property SelectedIndex As Integer
        Public Property Title As String
        Public Property TitleFont As System.Drawing.Font
        Public Property SubTitleFont As System.Drawing.Font
        Public Property ShowFinishButton As Status
        Public Property ShowNextButton As Status
        Public Property EnableNextButton As Status
    End Class
End Namespace
Namespace Global.Crownwood.DotNetMagic.Forms
    Public Class WizardDialog : Inherits System.Windows.Forms.Form
        Public Enum TitleModes
            None
        End Enum
        Protected WizardControl As Crownwood.DotNetMagic.Controls.WizardControl
        Public Property TitleMode As TitleModes
        Protected Overridable Sub OnWizardPageEnter(ByVal wp As Crownwood.DotNetMagic.Controls.WizardPage, ByVal wc As Crownwood.DotNetMagic.Controls.WizardControl)
        End Sub
        Protected Overridable Sub OnBackClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        End Sub
        Protected Overridable Sub OnNextClick(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs)
        End Sub
        Protected Overridable Sub OnFinishClick(ByVal sender As Object, ByVal e As EventArgs)
        End Sub
    End Class
End Namespace
