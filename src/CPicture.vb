' Holds an image on a shape that starts hidden, because the constructor clears the inherited
' Visible flag.
Imports System.Drawing

Public Class CPicture : Inherits CShapeBase
    Private _objImage As Image
    Public Property Image() As Image
        Get
            Return _objImage
        End Get
        Set(ByVal value As Image)
            _objImage = value
        End Set
    End Property
    Public Sub New()
        Visible = False
    End Sub
End Class
