Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Word bank of the framework activity, grouped by word length under headings such as "5 Letters".
''' CFrameWordBank.Build has no order or numbering, and the bank is rebuilt on every layout, so each
''' option redraws.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the word bank options.")> _
Public Class CWordBankPropertiesB
    Inherits CWordBankPropertiesBase

    Private _wordBankHeadings As String = "Letters"

    <PropGridX.DisplayName("Headings"), PropertyOrder(5), _
    Description("Determines the text after the word length in each heading, e.g. Letters gives 5 Letters.")> _
    Public Property WordBankHeadings() As String
        Get
            Return _wordBankHeadings
        End Get
        Set(ByVal Value As String)
            _wordBankHeadings = Value
            FireDocumentRefresh()
        End Set
    End Property

End Class
