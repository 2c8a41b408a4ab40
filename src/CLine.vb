' A line segment record holding two endpoints, an integer direction, a color, a pen width, a style
' name and a cell width, with Index and Key inherited from CObjectBase. Each coordinate getter
' reports a negative stored value as 0 but keeps the stored value itself, so X1 set to -5 reads
' back 0.
Option Explicit On

Public Class CLine

  Inherits CObjectBase

  Private _sngX1 As Single = 0
  Public Property X1() As Single
    Get
      If _sngX1 < 0 Then
        Return 0
      Else
        Return _sngX1
      End If
    End Get
    Set(ByVal Value As Single)
      _sngX1 = Value
    End Set
  End Property

  Private _sngX2 As Single = 0
  Public Property X2() As Single
    Get
      If _sngX2 < 0 Then
        Return 0
      Else
        Return _sngX2
      End If
    End Get
    Set(ByVal Value As Single)
      _sngX2 = Value
    End Set
  End Property

  Private _sngY1 As Single = 0
  Public Property Y1() As Single
    Get
      If _sngY1 < 0 Then
        Return 0
      Else
        Return _sngY1
      End If
    End Get
    Set(ByVal Value As Single)
      _sngY1 = Value
    End Set
  End Property

  Private _sngY2 As Single = 0
  Public Property Y2() As Single
    Get
      If _sngY2 < 0 Then
        Return 0
      Else
        Return _sngY2
      End If
    End Get
    Set(ByVal Value As Single)
      _sngY2 = Value
    End Set
  End Property

  ''' <summary>
  ''' Stored as given; nothing in this class checks its range.
  ''' </summary>
  Private _intDirection As Integer = 0
  Public Property Direction() As Integer
    Get
      Return _intDirection
    End Get
    Set(ByVal Value As Integer)
      _intDirection = Value
    End Set
  End Property

  Private _objColor As Color = Color.Black
  Public Property Color() As Color
    Get
      Return _objColor
    End Get
    Set(ByVal Value As Color)
      _objColor = Value
    End Set
  End Property

  ''' <summary>
  ''' Defaults to 1 when a line is created without one.
  ''' </summary>
  Private _sngWidth As Single = 1
  Public Property Width() As Single
    Get
      Return _sngWidth
    End Get
    Set(ByVal Value As Single)
      _sngWidth = Value
    End Set
  End Property

  ''' <summary>
  ''' A free string that defaults to "Solid"; nothing here checks it against a set of names.
  ''' </summary>
  Private _style As String = "Solid"
  Public Property Style() As String
    Get
      Return (_style)
    End Get
    Set(ByVal Value As String)
      _style = Value
    End Set
  End Property

  'This is the width of the cell.
  Private _sngCellWidth As Single = 0
  Public Property CellWidth() As Single
    Get
      Return _sngCellWidth
    End Get
    Set(ByVal Value As Single)
      _sngCellWidth = Value
    End Set
  End Property

  Public Sub New()

  End Sub

End Class
