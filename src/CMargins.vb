Option Explicit On

''' <summary>
''' Four integer margins, all 0 by default, marked serializable.
''' </summary>
<Serializable()> Public Class CMargins

  ''' <summary>
  ''' Serialization through the Serializable attribute stores these private backing fields rather
  ''' than the properties, so renaming any of the four changes the serialized form.
  ''' </summary>
  Private _intTop As Integer = 0
  Public Property Top() As Integer
    Get
      Return _intTop
    End Get
    Set(ByVal Value As Integer)
      ' Stores any Integer unchanged, negatives included; the other three setters work the same
      ' way.
      _intTop = Value
    End Set
  End Property

  Private _intBottom As Integer = 0
  Public Property Bottom() As Integer
    Get
      Return _intBottom
    End Get
    Set(ByVal Value As Integer)
      _intBottom = Value
    End Set
  End Property

  Private _intLeft As Integer = 0
  Public Property Left() As Integer
    Get
      Return _intLeft
    End Get
    Set(ByVal Value As Integer)
      _intLeft = Value
    End Set
  End Property

  Private _intRight As Integer = 0
  Public Property Right() As Integer
    Get
      Return _intRight
    End Get
    Set(ByVal Value As Integer)
      _intRight = Value
    End Set
  End Property

  ''' <summary>
  ''' Adds no setup of its own, so every margin keeps its zero initializer.
  ''' </summary>
  Public Sub New()

  End Sub

End Class
