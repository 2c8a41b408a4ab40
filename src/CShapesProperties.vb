Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CShapesProperties
    Inherits CPropertiesBase
    Public Property MyShapeLineColor As Color
    Public Property ShapeLineColor As String
    Public Property ShapeLineWidth As String
End Class
