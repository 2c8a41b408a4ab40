' Holds one character placed in the framework, a second copy of it in its original case, and its
' column, row and cell position. Every member is a plain stored value with no checks.
Option Strict On
Option Explicit On 




Public Class CFrameworkCharacter
    Inherits CObjectBase

    Private m_strModuleName As String = "CFrameworkCharacter"

    Private _character As Char
    ''' <summary>
    ''' Set separately from Character. Nothing here converts one into the other, so callers must
    ''' keep the two consistent.
    ''' </summary>
    Private _characterOriginalCase As Char
    ''' <summary>
    ''' Column, Row and Cell all start at zero and accept any integer, including negatives.
    ''' </summary>
    Private _intColumn As Integer = 0
    Private _intRow As Integer = 0
    Private _intCell As Integer = 0
    Public Property Character() As Char
        Get
            Return _character
        End Get
        Set(ByVal Value As Char)
            _character = Value
        End Set
    End Property
    Public Property CharOriginalCase() As Char
        Get
            Return _characterOriginalCase
        End Get
        Set(ByVal Value As Char)
            _characterOriginalCase = Value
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
End Class
