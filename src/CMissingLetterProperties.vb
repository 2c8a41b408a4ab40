Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Which letters the missing-letters sheet blanks and the mark put in their place.
''' GenerateActivityData reads all three, so each one regenerates.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the missing letters options.")> _
Public Class CMissingLetterProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CMissingLetterProperties"

    ''' <summary>
    ''' Defaults for a new sheet. None of the three setters checks its value, so whatever string the
    ''' grid's converter or the calling code passes is stored as is and left for the generator to
    ''' interpret.
    ''' </summary>
    Private _missingLetters As String = "Vowels"
    Private _missingLettersCustom As String = String.Empty
    Private _missingLetterReplacement As String = "Underline"

    <PropGridX.DisplayName("Missing Letters"), PropertyOrder(0), TypeConverter(GetType(MissingLettersConverter)), _
    Description("Specifies which letters are removed from the words.")> _
    Public Property MissingLetters() As String
        Get
            Return _missingLetters
        End Get
        Set(ByVal Value As String)
            _missingLetters = Value
            ' Fires only after the field is updated, so the regeneration reads the new value.
            FireDocumentGenerate()
        End Set
    End Property

    ''' <summary>
    ''' Free text with no converter, so the grid accepts anything. The setter regenerates on every
    ''' change even while Missing Letters is not Custom, because it never looks at that option.
    ''' </summary>
    <PropGridX.DisplayName("Custom Letters"), PropertyOrder(1), _
    Description("Specifies the letters or letter groups removed when Missing Letters is Custom, separated by commas, e.g. th, sh, ch.")> _
    Public Property MissingLettersCustom() As String
        Get
            Return _missingLettersCustom
        End Get
        Set(ByVal Value As String)
            _missingLettersCustom = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Replacement"), PropertyOrder(2), TypeConverter(GetType(MissingLetterReplacementConverter)), _
    Description("Specifies the mark shown in place of a missing letter.")> _
    Public Property MissingLetterReplacement() As String
        Get
            Return _missingLetterReplacement
        End Get
        Set(ByVal Value As String)
            _missingLetterReplacement = Value
            FireDocumentGenerate()
        End Set
    End Property

End Class
