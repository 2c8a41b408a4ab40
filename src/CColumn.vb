' A column shape that owns its own label, row, cell, table and capsule collections and a stored
' row count, on top of the position and size it inherits from CShapeBase. Each collection is
' created empty with the column and can be swapped out whole through its setter.
Option Explicit On

Public Class CColumn

  Inherits CShapeBase

  Private m_strModuleName As String = "CColumn"

  Private _objLabels As New CLabelCollection
  Public Property Labels() As CLabelCollection
    Get
      Return _objLabels
    End Get
    Set(ByVal Value As CLabelCollection)
      _objLabels = Value
    End Set
  End Property

  Private _objRows As New CRowCollection
  Public Property Rows() As CRowCollection
    Get
      Return _objRows
    End Get
    Set(ByVal Value As CRowCollection)
      _objRows = Value
    End Set
  End Property

  Private _objCells As New CCellCollection
  Public Property Cells() As CCellCollection
    Get
      Return _objCells
    End Get
    Set(ByVal Value As CCellCollection)
      _objCells = Value
    End Set
  End Property

  Private _objCapsules As New CCapsuleCollection
  Public Property Tables() As CTableCollection
    Get
      Return _objTables
    End Get
    Set(ByVal Value As CTableCollection)
      _objTables = Value
    End Set
  End Property

  Private _objTables As New CTableCollection
  Public Property Capsules() As CCapsuleCollection
    Get
      Return _objCapsules
    End Get
    Set(ByVal Value As CCapsuleCollection)
      _objCapsules = Value
    End Set
  End Property

  ''' <summary>
  ''' Kept apart from Rows, so it does not change when rows are added or removed; callers must set
  ''' it themselves.
  ''' </summary>
  Private _intNumberOfRows As Integer = 0
  Public Property NumberOfRows() As Integer
    Get
      Return _intNumberOfRows
    End Get
    Set(ByVal Value As Integer)
      _intNumberOfRows = Value
    End Set
  End Property

  Public Sub New()

  End Sub

  ''' <summary>
  ''' Only the horizontal extent is set here; top and height keep whatever values CShapeBase starts
  ''' them at.
  ''' </summary>
  Public Sub New(ByVal intWidth As Integer, ByVal intLeft As Integer)
    Width = intWidth
    Left = intLeft
  End Sub

End Class
