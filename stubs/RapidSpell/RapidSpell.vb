Option Strict On
Option Explicit On
' Stand-in for Keyoti RapidSpell (Com.Keyoti.RapidSpell), the spelling library behind FSpellCheck and
' CSpellChecker. The checking itself is done by WeCantSpell.Hunspell: DictFilePath names a Hunspell
' word file (the .dic format, shipped under the program's own .dict file names) with its affix file
' beside it under the same name and the extension .aff.
Imports System
Imports System.Collections
Imports System.Collections.Generic
Imports System.IO
Imports System.Text.RegularExpressions
Imports WeCantSpell.Hunspell

Namespace Global.Com.Keyoti.RapidSpell

    ''' <summary>
    ''' The tokenizer language. Every language is split into words the same way, so the value is
    ''' only kept.
    ''' </summary>
    Public Enum LanguageType
        EnglishUS
        French
        German
        Spanish
        Italian
        DutchSimple
        Portuguese
    End Enum

    ''' <summary>
    ''' Thrown by FindSuggestions when no bad word is current.
    ''' </summary>
    Public Class NoCurrentBadWordException : Inherits Exception
        Public Sub New()
            MyBase.New("There is no current bad word.")
        End Sub
    End Class

    ''' <summary>
    ''' A word that the dictionaries do not know, as found by NextBadWord.
    ''' </summary>
    Public Class BadWord
        Private ReadOnly m_strWord As String

        Public Sub New(ByVal word As String)
            m_strWord = word
        End Sub

        Public Function GetWord() As String
            Return m_strWord
        End Function
    End Class

    ''' <summary>
    ''' The user's own words, one a line in a UTF-8 file. Without a file the words last only as
    ''' long as the checker.
    ''' </summary>
    Public Class UserDictionary
        Private ReadOnly m_strPath As String
        Private ReadOnly m_objWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Public Sub New(ByVal path As String)
            m_strPath = path
            If path IsNot Nothing AndAlso File.Exists(path) Then
                For Each strLine As String In File.ReadAllLines(path, Text.Encoding.UTF8)
                    If strLine.Trim.Length > 0 Then m_objWords.Add(strLine.Trim)
                Next
            End If
        End Sub

        ''' <summary>
        ''' Adds the word to memory and to the end of the file. Returns False when the word was
        ''' already there.
        ''' </summary>
        Public Function AddWord(ByVal word As String) As Boolean
            If Not m_objWords.Add(word) Then Return False
            If m_strPath IsNot Nothing Then File.AppendAllText(m_strPath, word & Environment.NewLine, Text.Encoding.UTF8)
            Return True
        End Function

        Public Function Contains(ByVal word As String) As Boolean
            Return m_objWords.Contains(word)
        End Function
    End Class

    ''' <summary>
    ''' Finds the words of a text that neither the main dictionary nor the user dictionary knows,
    ''' one at a time from a position, and suggests replacements for the current one.
    ''' </summary>
    Public Class RapidSpellChecker

        ''' <summary>
        ''' A word is a run of letters, with apostrophes allowed between letters (don't, Anna's).
        ''' </summary>
        Private Shared ReadOnly s_objWordPattern As New Regex("\p{L}+(?:['’]\p{L}+)*")
        ''' <summary>
        ''' Loaded dictionaries by file path. FSpellCheck makes a new checker for every session, so
        ''' each file is read only once per run.
        ''' </summary>
        Private Shared ReadOnly s_objWordLists As New Dictionary(Of String, WordList)(StringComparer.OrdinalIgnoreCase)

        Private m_strText As String = String.Empty
        Private m_intPosition As Integer
        Private m_objCurrent As BadWord
        Private m_intStart As Integer
        Private m_intEnd As Integer
        Private m_objUserDictionary As New UserDictionary(Nothing)
        Private ReadOnly m_objIgnored As New HashSet(Of String)(StringComparer.Ordinal)

        Public Property DictFilePath As String
        Public Property LanguageParser As LanguageType

        ''' <summary>
        ''' Words added through userDictionary go to this file, and the words already in it are
        ''' accepted.
        ''' </summary>
        Public Sub SetUserDictionary(ByVal path As String)
            m_objUserDictionary = New UserDictionary(path)
        End Sub

        ''' <summary>
        ''' Takes a new text. Scanning starts again from its beginning.
        ''' </summary>
        Public Sub Check(ByVal text As String)
            m_strText = If(text, String.Empty)
            m_intPosition = 0
            m_objCurrent = Nothing
        End Sub

        ''' <summary>
        ''' Sets where the next scan begins. A word that starts before the position is passed over.
        ''' </summary>
        Public Sub SetPosition(ByVal position As Integer)
            m_intPosition = position
        End Sub

        ''' <summary>
        ''' Returns the first unknown word that starts at or after the position, and moves the
        ''' position past it. Returns Nothing when there is none, or when the dictionary cannot be
        ''' read.
        ''' </summary>
        Public Function NextBadWord() As BadWord
            m_objCurrent = Nothing
            Dim objWordList As WordList = LoadWordList()
            If objWordList Is Nothing Then Return Nothing
            For Each objMatch As Match In s_objWordPattern.Matches(m_strText)
                If objMatch.Index >= m_intPosition AndAlso Not IsKnown(objWordList, objMatch.Value) Then
                    m_intStart = objMatch.Index
                    m_intEnd = objMatch.Index + objMatch.Length
                    m_intPosition = m_intEnd
                    m_objCurrent = New BadWord(objMatch.Value)
                    Return m_objCurrent
                End If
            Next
            m_intPosition = m_strText.Length
            Return Nothing
        End Function

        ''' <summary>
        ''' Replacements for the current bad word, best first. The list may be empty.
        ''' </summary>
        Public Function FindSuggestions() As ArrayList
            If m_objCurrent Is Nothing Then Throw New NoCurrentBadWordException
            Return New ArrayList(New List(Of String)(LoadWordList().Suggest(m_objCurrent.GetWord())))
        End Function

        ''' <summary>
        ''' The word (exactly as written) is accepted for the rest of this checker's life.
        ''' </summary>
        Public Sub IgnoreAll(ByVal word As String)
            m_objIgnored.Add(word)
        End Sub

        Public ReadOnly Property currentBadWordStart As Integer
            Get
                Return m_intStart
            End Get
        End Property

        ''' <summary>
        ''' Start plus the length of the word.
        ''' </summary>
        Public ReadOnly Property currentBadWordEnd As Integer
            Get
                Return m_intEnd
            End Get
        End Property

        Public ReadOnly Property userDictionary As UserDictionary
            Get
                Return m_objUserDictionary
            End Get
        End Property

        Private Function IsKnown(ByVal objWordList As WordList, ByVal strWord As String) As Boolean
            Return m_objIgnored.Contains(strWord) OrElse m_objUserDictionary.Contains(strWord) OrElse
                objWordList.Check(strWord.Replace("’"c, "'"c))
        End Function

        ''' <summary>
        ''' The dictionary named by DictFilePath, or Nothing when it is not set or cannot be read.
        ''' </summary>
        Private Function LoadWordList() As WordList
            If String.IsNullOrEmpty(DictFilePath) Then Return Nothing
            SyncLock s_objWordLists
                Dim objWordList As WordList = Nothing
                If Not s_objWordLists.TryGetValue(DictFilePath, objWordList) Then
                    Try
                        objWordList = WordList.CreateFromFiles(DictFilePath, Path.ChangeExtension(DictFilePath, ".aff"))
                    Catch ex As Exception
                        objWordList = Nothing
                    End Try
                    s_objWordLists(DictFilePath) = objWordList
                End If
                Return objWordList
            End SyncLock
        End Function

    End Class

    ''' <summary>
    ''' Base of the program's spelling dialog (CSpellChecker). The controls exist before BuildGUI,
    ''' which the constructor calls so that a subclass can lay them out.
    ''' </summary>
    Public Class RapidSpellGUI : Inherits System.Windows.Forms.Form
        Protected ignoreButton As New System.Windows.Forms.Button
        Protected ignoreAllButton As New System.Windows.Forms.Button
        Protected addButton As New System.Windows.Forms.Button
        Protected changeButton As New System.Windows.Forms.Button
        Protected changeAllButton As New System.Windows.Forms.Button
        Protected Shadows cancelButton As New System.Windows.Forms.Button
        Protected notInDictionaryLabel As New System.Windows.Forms.Label
        Protected suggestionsLabel As New System.Windows.Forms.Label
        Protected queryWordPane As New System.Windows.Forms.TextBox
        Protected suggestionsList As New System.Windows.Forms.ListBox

        Public Sub New()
            MyBase.New()
            BuildGUI()
        End Sub

        ''' <summary>
        ''' Default layout: the controls one under another.
        ''' </summary>
        Protected Overridable Sub BuildGUI()
            Dim objTop As Integer = 0
            For Each objControl As System.Windows.Forms.Control In New System.Windows.Forms.Control() {notInDictionaryLabel, queryWordPane,
                    ignoreButton, ignoreAllButton, addButton, suggestionsLabel, suggestionsList, changeButton, changeAllButton, cancelButton}
                objControl.Top = objTop
                objTop += objControl.Height
                Controls.Add(objControl)
            Next
        End Sub
    End Class

End Namespace

Namespace Global.Keyoti.RapidSpell
    ' Imported by CJumblesActivity.vb; nothing in it is used.
    Public Class NamespaceMarker
    End Class
End Namespace
