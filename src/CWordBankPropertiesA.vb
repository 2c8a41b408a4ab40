Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Word bank of the word-list and cloze activities. Every option is read where the activity lays
''' out its word bank (ActivityLayout, which Refresh runs too), so each one redraws. Columns are
''' parsed as integers and the order and numbering strings are matched exactly by CWordBank.Build.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the word bank options.")> _
Public Class CWordBankPropertiesA
    Inherits CWordBankPropertiesBase

    Private _wordBankWordOrder As String = "Random"
    Private _wordBankNumbered As String = "No"

    <PropGridX.DisplayName("Word Order"), PropertyOrder(5), TypeConverter(GetType(OrderConverter)), _
    Description("Specifies the order of the words in the word bank.")> _
    Public Property WordBankWordOrder() As String
        Get
            Return _wordBankWordOrder
        End Get
        Set(ByVal Value As String)
            _wordBankWordOrder = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Numbered"), PropertyOrder(6), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the words in the word bank are numbered.")> _
    Public Property WordBankNumbered() As String
        Get
            Return _wordBankNumbered
        End Get
        Set(ByVal Value As String)
            _wordBankNumbered = Value
            FireDocumentRefresh()
        End Set
    End Property

End Class
