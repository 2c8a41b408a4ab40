' A serializable base that gives each object an Index, a Key, a Visible flag starting True, and
' two free string tags. The collections fill in Index and Key when an object is added.
' CDataCollection also renumbers Index after removals, while the column, label and line
' collections do not.
Option Explicit On

<Serializable()> Public Class CObjectBase

  Private _intIndex As Integer = 0
  Public Property Index() As Integer
    Get
      Return _intIndex
    End Get
    Set(ByVal Value As Integer)
      _intIndex = Value
    End Set
  End Property

  Private _strKey As String = ""
  Public Property Key() As String
    Get
      Return _strKey
    End Get
    Set(ByVal Value As String)
      _strKey = Value
    End Set
  End Property

  Private _blnVisible As Boolean = True
  Public Property Visible() As Boolean
    Get
      Return _blnVisible
    End Get
    Set(ByVal Value As Boolean)
      _blnVisible = Value
    End Set
  End Property

  Private _tag1 As String = String.Empty
  Public Property Tag1() As String
    Get
      Return _tag1
    End Get
    Set(ByVal Value As String)
      _tag1 = Value
    End Set
  End Property

  Private _tag2 As String = String.Empty
  Public Property Tag2() As String
    Get
      Return _tag2
    End Get
    Set(ByVal Value As String)
      _tag2 = Value
    End Set
  End Property

  Public Sub New()

  End Sub

End Class
