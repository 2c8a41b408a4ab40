Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CCapsule
    Inherits CObjectBase
    Public Property BezierEnd As New CBezierCurve
    Public Property BezierStart As New CBezierCurve
    Public Property CellEnd As Integer
    Public Property CellStart As Integer
    Public Property CellWidth As Single
    Public Property Color As Color
    Public Property Direction As Integer
    Public Sub GetCapsuleDimensions(ByVal sngZoom As Single, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer)
    End Sub
    Public Sub GetLineDimensions(ByVal sngZoom As Single, ByVal intLeftOffSet As Integer, ByVal intTopOffSet As Integer)
    End Sub
    Public Property LineC As New CLine
    Public Property LineL As New CLine
    Public Property LineR As New CLine
    Public Property LineWidth As Single
    Public Property Style As String
    Public Property X1 As Single
    Public Property X2 As Single
    Public Property Y1 As Single
    Public Property Y2 As Single
End Class
Public Enum CapsuleDirection
    Left
    Right
    Up
    Down
End Enum
