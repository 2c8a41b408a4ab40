Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CHeader
    Public Sub Draw(ByVal objGraphics As Graphics, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer, ByVal sngZoom As Single, ByVal objStringFormat As StringFormat)
    End Sub
    Public Property Height As Single
    Public Property Left As Single
    Public Property Top As Single
    Public Sub UpdateAdditional(ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single, ByVal objProperties As CHeaderSubPageProperties)
    End Sub
    Public Sub UpdatePrimary(ByVal sngLeft As Single, ByVal sngTop As Single, ByVal sngWidth As Single, ByVal objProperties As CHeaderFirstPageProperties)
    End Sub
    Public Property Visible As Boolean
    Public Property Width As Single
End Class
