Option Strict Off
Imports System.ComponentModel
Imports System.Drawing.Design

Public Class CHeaderPictureProperties
    Inherits CPropertiesBase
    Public Property ImagePath As String
    Public Property Picture As Image
    Public Property PictureAlign As String
    Public Property PictureVisible As String
End Class
