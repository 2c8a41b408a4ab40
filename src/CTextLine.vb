' A line of text with a height and a top offset; both getters report a negative stored value as 0,
' so a Top set to -3 reads back 0 while the field keeps -3.
Option Explicit On

Public Class CTextLine

  Inherits CObjectBase

  Private _strText As String = String.Empty
  Public Property Text() As String
    Get
      Return _strText
    End Get
    Set(ByVal Value As String)
      _strText = Value
    End Set
  End Property

  'This is the height of the line.
  Private _sngHeight As Single = 0
  Public Property Height() As Single
    Get
      If _sngHeight < 0 Then
        Return 0
      Else
        Return _sngHeight
      End If
    End Get
    Set(ByVal Value As Single)
      _sngHeight = Value
    End Set
  End Property

  Private _sngTop As Single = 0
  Public Property Top() As Single
    Get
      If _sngTop < 0 Then
        Return 0
      Else
        Return _sngTop
      End If
    End Get
    Set(ByVal Value As Single)
      _sngTop = Value
    End Set
  End Property

  Public Sub New()

  End Sub

End Class
