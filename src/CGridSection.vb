' Holds the row and column bounds of a grid section and picks a random rectangular blank area
' inside it. The caller sets NumberOfCols, NumberOfRows, FirstCol and FirstRow before calling
' CalculateHole, which then fills in the blank column and row properties. LastCol and LastRow are
' stored but are not read there.
Option Explicit On

Imports System.Math

Public Class CGridSection

  Private m_strModuleName As String = "CGridSection"

  Private _intNumberOfRows As Integer
  Public Property NumberOfRows() As Integer
    Get
      Return _intNumberOfRows
    End Get
    Set(ByVal Value As Integer)
      _intNumberOfRows = Value
    End Set
  End Property

  Private _intNumberOfCols As Integer
  Public Property NumberOfCols() As Integer
    Get
      Return _intNumberOfCols
    End Get
    Set(ByVal Value As Integer)
      _intNumberOfCols = Value
    End Set
  End Property

  Private _intFirstCol As Integer
  Public Property FirstCol() As Integer
    Get
      Return _intFirstCol
    End Get
    Set(ByVal Value As Integer)
      _intFirstCol = Value
    End Set
  End Property

  Private _intLastCol As Integer
  Public Property LastCol() As Integer
    Get
      Return _intLastCol
    End Get
    Set(ByVal Value As Integer)
      _intLastCol = Value
    End Set
  End Property

  Private _intFirstRow As Integer
  Public Property FirstRow() As Integer
    Get
      Return _intFirstRow
    End Get
    Set(ByVal Value As Integer)
      _intFirstRow = Value
    End Set
  End Property

  Private _intLastRow As Integer
  Public Property LastRow() As Integer
    Get
      Return _intLastRow
    End Get
    Set(ByVal Value As Integer)
      _intLastRow = Value
    End Set
  End Property

  Private _intNumberOfBlankRows As Integer
  Public Property NumberOfBlankRows() As Integer
    Get
      Return _intNumberOfBlankRows
    End Get
    Set(ByVal Value As Integer)
      _intNumberOfBlankRows = Value
    End Set
  End Property

  Private _intNumberOfBlankCols As Integer
  Public Property NumberOfBlankCols() As Integer
    Get
      Return _intNumberOfBlankCols
    End Get
    Set(ByVal Value As Integer)
      _intNumberOfBlankCols = Value
    End Set
  End Property

  Private _intFirstBlankCol As Integer
  Public Property FirstBlankCol() As Integer
    Get
      Return _intFirstBlankCol
    End Get
    Set(ByVal Value As Integer)
      _intFirstBlankCol = Value
    End Set
  End Property

  Private _intLastBlankCol As Integer
  Public Property LastBlankCol() As Integer
    Get
      Return _intLastBlankCol
    End Get
    Set(ByVal Value As Integer)
      _intLastBlankCol = Value
    End Set
  End Property

  Private _intFirstBlankRow As Integer
  Public Property FirstBlankRow() As Integer
    Get
      Return _intFirstBlankRow
    End Get
    Set(ByVal Value As Integer)
      _intFirstBlankRow = Value
    End Set
  End Property

  Private _intLastBlankRow As Integer
  Public Property LastBlankRow() As Integer
    Get
      Return _intLastBlankRow
    End Get
    Set(ByVal Value As Integer)
      _intLastBlankRow = Value
    End Set
  End Property

  ''' <summary>
  ''' Columns and rows are handled alike, each with its own draws from Rnd. One draw sizes the hole
  ''' at 40-70% of the section, and another places its start 30-70% of the way into the space left
  ''' over. For example, with FirstCol 0 and 10 columns, a first draw of 5 gives 5 blank columns. A
  ''' second draw of 6 then gives FirstBlankCol = CInt(0 + 5 * 0.6) = 3 and LastBlankCol = 8.
  ''' </summary>
  Public Sub CalculateHole()
    Try
      Dim intNumber As Integer = 0
      Dim sngFraction As Single = 0

      intNumber = CInt(Int(4 * Rnd() + 4))  '4-7
      sngFraction = intNumber / 10
      ' CInt rounds halves to even, so 5 columns at a fraction of 0.5 give 2 blank columns, not 3.
      NumberOfBlankCols = CInt(NumberOfCols * sngFraction)

      intNumber = CInt(Int(5 * Rnd() + 3))  '3-7
      sngFraction = intNumber / 10
      FirstBlankCol = CInt(FirstCol + (NumberOfCols - NumberOfBlankCols) * sngFraction)
      ' LastBlankCol is the start plus the count, in the same units as FirstCol.
      LastBlankCol = FirstBlankCol + NumberOfBlankCols

      intNumber = CInt(Int(4 * Rnd() + 4))  '4-7
      sngFraction = intNumber / 10
      NumberOfBlankRows = CInt(NumberOfRows * sngFraction)

      intNumber = CInt(Int(5 * Rnd() + 3))  '3-7
      sngFraction = intNumber / 10
      ' Placement works as for columns but is measured from FirstRow. A section of 0 rows yields a
      ' zero-row hole that starts at FirstRow.
      FirstBlankRow = CInt(FirstRow + (NumberOfRows - NumberOfBlankRows) * sngFraction)
      LastBlankRow = FirstBlankRow + NumberOfBlankRows

    Catch exc As Exception
      MExceptionHandler.HandleException(Me.m_strModuleName, exc)
    End Try
  End Sub

End Class
