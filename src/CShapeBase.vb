Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

<Serializable()> Public Class CShapeBase
    Inherits CObjectBase
    Public Property BackColor As Color
    Public Property Borders As New CBorders
    Public Property Height As Single
    Public Property Left As Single
    Public Property Lines As New CLineCollection
    Public Property Top As Single
    Public Property Width As Single
End Class
