' Holds one character, a second character meant for its original case, and integer column, row and
' cell positions that start at zero. Each property simply reads or writes its backing field with
' no checks.
Imports System.Windows.Forms


Public Class CCharacter
    Inherits CObjectBase

    Private m_strModuleName As String = "CCharacter"

Private _character As Char
''' <summary>
''' Set on its own rather than derived from Character, so Character can later be changed, for
''' example to another case, while this value stays as it was set; nothing here keeps the two in
''' step.
''' </summary>
Private _characterOriginalCase As Char
    Private _intColumn As Integer = 0
    Private _intRow As Integer = 0
    Private _intCell As Integer = 0

#Region " Properties "

    Public Property Character() As Char
        Get
            Return Me._character
        End Get
        Set(ByVal vNewvalue As Char)
            Me._character = vNewvalue
        End Set
    End Property

    Public Property CharOriginalCase() As Char
        Get
            Return Me._characterOriginalCase
        End Get
        Set(ByVal vNewvalue As Char)
            Me._characterOriginalCase = vNewvalue
        End Set
    End Property

    Public Property Column() As Integer
        Get
            Return Me._intColumn
        End Get
        Set(ByVal vNewvalue As Integer)
            Me._intColumn = vNewvalue
        End Set
    End Property

    Public Property Row() As Integer
        Get
            Return Me._intRow
        End Get
        Set(ByVal vNewvalue As Integer)
            Me._intRow = vNewvalue
        End Set
    End Property

    Public Property Cell() As Integer
        Get
            Return Me._intCell
        End Get
        Set(ByVal vNewvalue As Integer)
            Me._intCell = vNewvalue
        End Set
    End Property

#End Region

End Class	
