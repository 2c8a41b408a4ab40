''' <summary>
''' Holds one placed crossword entry: its answer word, a modified form of that word, its clue, an
''' orientation string, a grid position as column, row and cell, a character collection, a
''' per-instance IndexNumber and WordNumber, and a CrosswordNumber counter shared by every instance.
''' The class only stores values that callers fill in. CCrosswordClues reads Orientation,
''' IndexNumber, Clue and Word from a collection of these entries to build the printed clue list. It
''' matches Orientation against "across" and "down" and uses IndexNumber as the printed clue number.
''' </summary>
Public Class CCrossword
    Inherits CObjectBase

    Private m_strModuleName As String = "CCrossword"


    Public Sub New()
    End Sub

    ''' <summary>
    ''' Used as the clue number. CCrosswordClues lists only entries whose value is from 1 to the
    ''' crossword count, and when several entries of one orientation share a number it keeps the
    ''' first one it finds.
    ''' </summary>
    Private _intIndexNumber As Integer = 0

    Public Property IndexNumber() As Integer
        Get
            Return _intIndexNumber
        End Get
        Set(ByVal Value As Integer)
            _intIndexNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared, so one value serves the whole class: setting it through any instance changes it for
    ''' every CCrossword, unlike IndexNumber.
    ''' </summary>
    Private Shared _intCrosswordNumber As Integer = 0


    Public Shared Property CrosswordNumber() As Integer
        Get
            Return _intCrosswordNumber
        End Get
        Set(ByVal Value As Integer)
            _intCrosswordNumber = Value
        End Set
    End Property

    Private _intWordNumber As Integer = 0
    Private _strWord As String = String.Empty
    Private _strModifiedWord As String = String.Empty
    ''' <summary>
    ''' When this is empty, the clue list shows Word in its place.
    ''' </summary>
    Private _strClue As String = String.Empty
    ''' <summary>
    ''' CCrosswordClues compares this with "across" and "down", and an entry holding any other value
    ''' is left out of the clue list.
    ''' </summary>
    Private _strOrientation As String = String.Empty
    Private _intColumn As Integer = 0
    Private _intRow As Integer = 0
    Private _intCell As Integer = 0

    Private _characters As New CCharacterCollection

    Public Property WordNumber() As Integer
        Get
            Return _intWordNumber
        End Get
        Set(ByVal Value As Integer)
            _intWordNumber = Value
        End Set
    End Property

    Public Property Characters() As CCharacterCollection
        Get
            Return _characters
        End Get
        Set(ByVal Value As CCharacterCollection)
            _characters = Value
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return _intColumn
        End Get
        Set(ByVal Value As Integer)
            _intColumn = Value
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return _intRow
        End Get
        Set(ByVal Value As Integer)
            _intRow = Value
        End Set
    End Property

    Public Property Cell() As Integer
        Get
            Return _intCell
        End Get
        Set(ByVal Value As Integer)
            _intCell = Value
        End Set
    End Property

    Public Property Word() As String
        Get
            Return _strWord
        End Get
        Set(ByVal Value As String)
            _strWord = Value
        End Set
    End Property

    Public Property ModifiedWord() As String
        Get
            Return _strModifiedWord
        End Get
        Set(ByVal Value As String)
            _strModifiedWord = Value
        End Set
    End Property

    Public Property Clue() As String
        Get
            Return _strClue
        End Get
        Set(ByVal Value As String)
            _strClue = Value
        End Set
    End Property

    Public Property Orientation() As String
        Get
            Return _strOrientation
        End Get
        Set(ByVal Value As String)
            _strOrientation = Value
        End Set
    End Property
End Class
