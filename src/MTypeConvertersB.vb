Imports System.ComponentModel

''' <summary>
''' Common body of the pick lists in this file. The grid shows Values as a drop-down and accepts
''' nothing else. Each list holds exactly the strings that the readers of its properties handle,
''' and it always includes the property's default.
''' </summary>
<System.Runtime.InteropServices.ComVisible(False)> _
Public MustInherit Class CListConverter
    Inherits StringConverter
    ''' <summary>
    ''' The entries in the order the drop-down shows them. They are text, not numbers: the chosen
    ''' string itself becomes the property value.
    ''' </summary>
    Protected MustOverride ReadOnly Property Values() As String()
    Public Overloads Overrides Function GetStandardValuesSupported(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
    Public Overloads Overrides Function GetStandardValues(ByVal context As ITypeDescriptorContext) As TypeConverter.StandardValuesCollection
        Return New TypeConverter.StandardValuesCollection(Values)
    End Function
    Public Overloads Overrides Function GetStandardValuesExclusive(ByVal context As ITypeDescriptorContext) As Boolean
        Return True
    End Function
End Class

''' <summary>
''' CAlphabeticalActivity tests for "Descending"; any other value sorts ascending.
''' </summary>
Public Class AlphabeticalOrderConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"Ascending", "Descending"}
        End Get
    End Property
End Class

''' <summary>
''' Blank lengths of the missing-words sheet: one underscore more than the word has letters, or
''' 6, 9 or 12 underscores.
''' </summary>
Public Class ClozeLineLengthConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"Auto Length", "Standard", "Longer", "Longest"}
        End Get
    End Property
End Class

''' <summary>
''' Matching treats anything but "1" as two columns and Word Shapes lays out at most two, so the
''' shared list stops at 2.
''' </summary>
Public Class ColumnsConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"1", "2"}
        End Get
    End Property
End Class

''' <summary>
''' The decoder types CDecodingActivity builds a key for.
''' </summary>
Public Class DecoderTypeConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"Alphabetic", "Numeric", "Numeric Ordered", "Letter Before", "Letter After"}
        End Get
    End Property
End Class

''' <summary>
''' Letters hidden per word; a count at or above a word's length hides all but one letter.
''' </summary>
Public Class HiddenLettersConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"1", "2", "3", "4", "5"}
        End Get
    End Property
End Class

Public Class JumbleTypeConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"Scrambled", "Reversed", "Split"}
        End Get
    End Property
End Class

''' <summary>
''' Extra space in page units added to each line or question. The defaults are 16, and 30 for
''' Hidden Letters. Scrambled Sentences uses the value as the answer box height, so the list
''' starts above 0.
''' </summary>
Public Class LineSpacingConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"4", "8", "12", "16", "20", "24", "30", "36", "40"}
        End Get
    End Property
End Class

''' <summary>
''' Names of the dash styles that MUtilities.GetLineStyle maps for the answer lines.
''' </summary>
Public Class LineStyleConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"Solid", "Dash", "Dot", "DashDot", "DashDotDot"}
        End Get
    End Property
End Class

''' <summary>
''' A 3x3 square sums to 15 and a 4x4 square to 34.
''' </summary>
Public Class MagicSquareSizeConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"3x3", "4x4"}
        End Get
    End Property
End Class

''' <summary>
''' Answer lines per question; 0 gives cells with no answer lines.
''' </summary>
Public Class NumberOfLinesConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"0", "1", "2", "3", "4", "5"}
        End Get
    End Property
End Class

''' <summary>
''' How many decoder letters the cryptogram gives away.
''' </summary>
Public Class SolutionTypeConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"All", "None", "1", "5", "10"}
        End Get
    End Property
End Class

Public Class SpiralDirectionConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"In", "Out"}
        End Get
    End Property
End Class

''' <summary>
''' Square sizes, which also become the letter font size. Crossword, Framework and Spiral default
''' to 14, the word search grid to 12.
''' </summary>
Public Class SquareSizeConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20"}
        End Get
    End Property
End Class

''' <summary>
''' Matching answer line length: 1, 1.2 or 1.4 times the longest answer.
''' </summary>
Public Class WordSpaceConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"Regular", "Large", "X-Large"}
        End Get
    End Property
End Class

''' <summary>
''' Hint settings of Crossword, Framework and Word Shapes: none, the first letter of each word, or
''' every 20th, 10th, 5th or 3rd letter.
''' </summary>
Public Class HintsConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"No Hints", "First Letter", "5% Hints", "10% Hints", "20% Hints", "33% Hints"}
        End Get
    End Property
End Class

''' <summary>
''' Which letters the missing-letters sheet blanks. The numbered entries are read from their first
''' character, so counts stop at 6.
''' </summary>
Public Class MissingLettersConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"Vowels", "Consonants", "Random", "1 Letter", "2 Letters", "3 Letters", "4 Letters", "5 Letters", "6 Letters", "Custom"}
        End Get
    End Property
End Class

''' <summary>
''' The mark put in place of a missing letter: "•", "-" or " _ ".
''' </summary>
Public Class MissingLetterReplacementConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"Dot", "Dash", "Underline"}
        End Get
    End Property
End Class

''' <summary>
''' Missing words per sentence. The word list under each sentence is lettered from the first 12
''' letters of the alphabet, and the first word of a sentence is never taken.
''' </summary>
Public Class MissingWordsConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"1", "2", "3", "4", "5"}
        End Get
    End Property
End Class

''' <summary>
''' Rows or columns of the word search grid.
''' </summary>
Public Class GridSizeConverter
    Inherits CListConverter
    Protected Overrides ReadOnly Property Values() As String()
        Get
            Return New String() {"8", "9", "10", "11", "12", "13", "14", "15", "16", "17", "18", "19", "20", "21", "22", "23", "24", "25"}
        End Get
    End Property
End Class
