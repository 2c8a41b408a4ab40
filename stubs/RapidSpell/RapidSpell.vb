Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Namespace Global.Com.Keyoti.RapidSpell
    Public Enum LanguageType
        EnglishUS
        French
        German
        Spanish
        Italian
        DutchSimple
        Portuguese
    End Enum
    Public Class NoCurrentBadWordException : Inherits Exception
    End Class
    Public Class BadWord
        Public Function GetWord() As String
        End Function
    End Class
    Public Class UserDictionary
        Public Function AddWord(ByVal word As String) As Boolean
        End Function
    End Class
    Public Class RapidSpellChecker
        Public Property DictFilePath As String
        Public Property LanguageParser As LanguageType
        Public Sub SetUserDictionary(ByVal path As String)
        End Sub
        Public Sub Check(ByVal text As String)
        End Sub
        Public Sub SetPosition(ByVal position As Integer)
        End Sub
        Public Function NextBadWord() As BadWord
        End Function
        Public Function FindSuggestions() As ArrayList
        End Function
        Public Sub IgnoreAll(ByVal word As String)
        End Sub
        Public ReadOnly Property currentBadWordStart As Integer
            Get
            End Get
        End Property
        Public ReadOnly Property currentBadWordEnd As Integer
            Get
            End Get
        End Property
        Public ReadOnly Property userDictionary As UserDictionary
            Get
            End Get
        End Property
    End Class
    Public Class RapidSpellGUI : Inherits System.Windows.Forms.Form
        Protected ignoreButton As System.Windows.Forms.Button
        Protected ignoreAllButton As System.Windows.Forms.Button
        Protected addButton As System.Windows.Forms.Button
        Protected changeButton As System.Windows.Forms.Button
        Protected changeAllButton As System.Windows.Forms.Button
        Protected Shadows cancelButton As System.Windows.Forms.Button
        Protected notInDictionaryLabel As System.Windows.Forms.Label
        Protected suggestionsLabel As System.Windows.Forms.Label
        Protected queryWordPane As System.Windows.Forms.TextBox
        Protected suggestionsList As System.Windows.Forms.ListBox
        Protected Overridable Sub BuildGUI()
        End Sub
    End Class
End Namespace
Namespace Global.Keyoti.RapidSpell
    ' Imported by CJumblesActivity.vb; nothing in it is used.
    Public Class NamespaceMarker
    End Class
End Namespace
