Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Namespace Global
Public Class HelpBalloon : Inherits System.Windows.Forms.Form
    Public ReadOnly Property Label As System.Windows.Forms.Label
        Get
        End Get
    End Property
    Public Overloads Sub Show(ByVal target As System.Windows.Forms.Control, ByVal arg As Boolean)
    End Sub
End Class
End Namespace
