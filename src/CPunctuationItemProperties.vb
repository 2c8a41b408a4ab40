Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Which marks the punctuation sheet removes. GenerateActivityData reads every option, so each one
''' regenerates.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the punctuation options.")> _
Public Class CPunctuationItemProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CPunctuationItemProperties"

    ''' <summary>
    ''' The Yes/No options are held as the strings YesNoConverter offers. By default periods,
    ''' commas, question marks and exclamation marks are removed, and the other marks are kept.
    ''' </summary>
    Private _periods As String = "Yes"
    Private _commas As String = "Yes"
    Private _colons As String = "No"
    Private _semicolons As String = "No"
    Private _questions As String = "Yes"
    Private _exclamations As String = "Yes"
    Private _hyphens As String = "No"
    Private _apostrophes As String = "No"
    Private _quotations As String = "No"
    ''' <summary>
    ''' By its description this option lowers capital letters rather than removing a mark, yet it is
    ''' stored and regenerated the same way as the others.
    ''' </summary>
    Private _uppercase As String = "No"
    ''' <summary>
    ''' Free text with no converter, so any string is stored unchecked. Splitting it at the slashes
    ''' is left to whatever reads it.
    ''' </summary>
    Private _customRemove As String = String.Empty

    ''' <summary>
    ''' PropertyOrder runs from 0 to 10 in the same order as the fields above, and that sets the
    ''' order of the grid rows.
    ''' </summary>
    <PropGridX.DisplayName("Periods"), PropertyOrder(0), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the periods are removed from the text.")> _
    Public Property Periods() As String
        Get
            Return _periods
        End Get
        Set(ByVal Value As String)
            ' No setter compares the value against the Yes/No choices, so code that assigns
            ' another string stores it as is. How such a value is read depends on the generator.
            _periods = Value
            ' Fires after the field is set, so the regeneration sees the new value. Every setter
            ' in this class regenerates, even when the value is unchanged.
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Commas"), PropertyOrder(1), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the commas are removed from the text.")> _
    Public Property Commas() As String
        Get
            Return _commas
        End Get
        Set(ByVal Value As String)
            _commas = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Colons"), PropertyOrder(2), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the colons are removed from the text.")> _
    Public Property Colons() As String
        Get
            Return _colons
        End Get
        Set(ByVal Value As String)
            _colons = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Semicolons"), PropertyOrder(3), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the semicolons are removed from the text.")> _
    Public Property Semicolons() As String
        Get
            Return _semicolons
        End Get
        Set(ByVal Value As String)
            _semicolons = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Question Marks"), PropertyOrder(4), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the question marks are removed from the text.")> _
    Public Property Questions() As String
        Get
            Return _questions
        End Get
        Set(ByVal Value As String)
            _questions = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Exclamation Marks"), PropertyOrder(5), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the exclamation marks are removed from the text.")> _
    Public Property Exclamations() As String
        Get
            Return _exclamations
        End Get
        Set(ByVal Value As String)
            _exclamations = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Hyphens"), PropertyOrder(6), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the hyphens are removed from the text.")> _
    Public Property Hyphens() As String
        Get
            Return _hyphens
        End Get
        Set(ByVal Value As String)
            _hyphens = Value
            FireDocumentGenerate()
        End Set
    End Property

    ''' <summary>
    ''' Apostrophes default to No, so contractions keep their apostrophe on a new sheet.
    ''' </summary>
    <PropGridX.DisplayName("Apostrophes"), PropertyOrder(7), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the apostrophes are removed from the text.")> _
    Public Property Apostrophes() As String
        Get
            Return _apostrophes
        End Get
        Set(ByVal Value As String)
            _apostrophes = Value
            FireDocumentGenerate()
        End Set
    End Property

    ''' <summary>
    ''' Defaults to No, so quoted speech keeps its marks unless this is switched on.
    ''' </summary>
    <PropGridX.DisplayName("Quotation Marks"), PropertyOrder(8), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the quotation marks are removed from the text.")> _
    Public Property Quotations() As String
        Get
            Return _quotations
        End Get
        Set(ByVal Value As String)
            _quotations = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Capital Letters"), PropertyOrder(9), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the capital letters are changed to lower case.")> _
    Public Property Uppercase() As String
        Get
            Return _uppercase
        End Get
        Set(ByVal Value As String)
            ' Regenerates like the removal options, since a change of case alters the text the
            ' sheet prints.
            _uppercase = Value
            FireDocumentGenerate()
        End Set
    End Property

    ''' <summary>
    ''' Order 10 puts the free-text field last, after the ten Yes/No options.
    ''' </summary>
    <PropGridX.DisplayName("Other Characters"), PropertyOrder(10), _
    Description("Specifies other characters to remove, separated by a slash, e.g. ( / ).")> _
    Public Property CustomRemove() As String
        Get
            Return _customRemove
        End Get
        Set(ByVal Value As String)
            ' Stored verbatim, including any spaces around the slashes. Trimming, if any, is up to
            ' whatever reads this value.
            _customRemove = Value
            FireDocumentGenerate()
        End Set
    End Property

End Class
