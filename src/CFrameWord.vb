Option Explicit On
''' <summary>
''' One word placed in the foundation, with its clue, its position in the table and its characters.
''' </summary>
Public Class CFrameWord
    Inherits CObjectBase

#Region " Constructors "
    Public Sub New()
        ' Every field below starts at its declared default: 0 for numbers and String.Empty for
        ' text.
        MyBase.New()
    End Sub
#End Region
    Private m_strModuleName As String = "CFrameWord"

#Region " Variables "
    Private _intIndexNumber As Integer = 0                        ' Index number
    Private _intWordNumber As Integer = 0                         ' Word number
    Private _strWord As String = String.Empty                       ' Word
    ''' <summary>
    ''' Kept apart from Word, so changing one never alters the other.
    ''' </summary>
    Private _strModifiedWord As String = String.Empty               ' The modified word
    Private _strClue As String = String.Empty                       ' Definition or synonym for word
    Private _strOrientation As String = String.Empty                ' Orientation of the word in the foundation
    ''' <summary>
    ''' Column, Row and Cell all start at 0, so an unplaced word looks the same as one placed at
    ''' position 0.
    ''' </summary>
    Private _intColumn As Integer = 0                               ' Column number in the table
    Private _intRow As Integer = 0                                  ' Row number in the table
    Private _intCell As Integer = 0                                 ' Index of the cell in the row
    ''' <summary>
    ''' Created with each word, so Characters is never Nothing unless the setter is given Nothing.
    ''' </summary>
    Private _characters As New CFrameworkCharacterCollection   ' Collection of character objects
#End Region

#Region " Properties "
    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the index number.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property IndexNumber() As Integer
        Get
            Return Me._intIndexNumber
        End Get
        Set(ByVal Value As Integer)
            Me._intIndexNumber = Value
        End Set
    End Property
    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the word number.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property WordNumber() As Integer
        Get
            Return Me._intWordNumber
        End Get
        Set(ByVal Value As Integer)
            Me._intWordNumber = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the characters used to display the word in the
    ''' foundation.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property Characters() As CFrameworkCharacterCollection
        Get
            ' This returns the stored collection itself. Changes made through it affect this word.
            Return Me._characters
        End Get
        Set(ByVal Value As CFrameworkCharacterCollection)
            ' This stores the collection passed in. Later changes to that collection show up here.
            Me._characters = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or set the column number of the word in the foundation.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property Column() As Integer
        Get
            Return Me._intColumn
        End Get
        Set(ByVal Value As Integer)
            Me._intColumn = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or set the row number of the word in the foundation.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property Row() As Integer
        Get
            Return Me._intRow
        End Get
        Set(ByVal Value As Integer)
            Me._intRow = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or set the index of the cell in which the word is contained
    ''' in the row in the foundation.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property Cell() As Integer
        Get
            Return Me._intCell
        End Get
        Set(ByVal Value As Integer)
            Me._intCell = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the word.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property Word() As String
        Get
            Return Me._strWord
        End Get
        Set(ByVal Value As String)
            Me._strWord = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or sets the modified word.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property ModifiedWord() As String
        Get
            Return Me._strModifiedWord
        End Get
        Set(ByVal Value As String)
            Me._strModifiedWord = Value
        End Set
    End Property
    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or set the clue.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property Clue() As String
        Get
            Return Me._strClue
        End Get
        Set(ByVal Value As String)
            Me._strClue = Value
        End Set
    End Property

    ''' --------------------------------------------------------------------
    ''' <summary>
    ''' Gets or set the orientation of the word in the foundation.
    ''' </summary>
    ''' --------------------------------------------------------------------
    Public Property Orientation() As String
        Get
            Return Me._strOrientation
        End Get
        Set(ByVal Value As String)
            Me._strOrientation = Value
        End Set
    End Property
#End Region

End Class
