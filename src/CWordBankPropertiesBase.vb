Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' The options every word bank has (CWordBankPropertiesA, CWordBankPropertiesB). Each is read where
''' the activity lays out its word bank, so each one redraws. Columns are parsed as integers.
''' </summary>
Public MustInherit Class CWordBankPropertiesBase
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CWordBankPropertiesBase"

    Private _wordBankVisible As String = "Yes"
    Private _wordBankFont As String = GetDefaultWorksheetFontString(12)
    Private _myWordBankFont As Font = GetDefaultWorksheetFont(12)
    Private _wordBankColor As String = "Black"
    Private _myWordBankColor As Color = Color.Black
    Private _wordBankTextCase As String = "Original Case"
    Private _wordBankColumns As String = "4"
    Private _wBBorder As New CBorderProperties

    <PropGridX.DisplayName("Visible"), PropertyOrder(0), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the word bank is visible.")> _
    Public Property WordBankVisible() As String
        Get
            Return _wordBankVisible
        End Get
        Set(ByVal Value As String)
            _wordBankVisible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Font"), PropertyOrder(1), Editor(GetType(EditorFont), GetType(UITypeEditor)), _
    Description("The font used to display the word bank. Press the ellipsis button to display the font selection dialog.")> _
    Public Property WordBankFont() As String
        Get
            Return _wordBankFont
        End Get
        Set(ByVal Value As String)
            If IsValidFont(Value) Then
                MyWordBankFont = GetFontFromShortString(Value)
                _wordBankFont = GetShortStringFromFont(MyWordBankFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyWordBankFont() As Font
        Get
            Return _myWordBankFont
        End Get
        Set(ByVal Value As Font)
            _myWordBankFont = Value
        End Set
    End Property

    <PropGridX.DisplayName("Font Color"), PropertyOrder(2), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the word bank. Press the ellipsis button to display the color selection dialog.")> _
    Public Property WordBankColor() As String
        Get
            Return _wordBankColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _wordBankColor = Value
                MyWordBankColor = GetColorFromString(_wordBankColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyWordBankColor() As Color
        Get
            Return _myWordBankColor
        End Get
        Set(ByVal Value As Color)
            _myWordBankColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Case"), PropertyOrder(3), TypeConverter(GetType(TextCaseConverter)), _
    Description("Specifies the case the word bank is displayed in.")> _
    Public Property WordBankTextCase() As String
        Get
            Return _wordBankTextCase
        End Get
        Set(ByVal Value As String)
            _wordBankTextCase = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Columns"), PropertyOrder(4), TypeConverter(GetType(WordBankColumnsConverter)), _
    Description("Determines the number of columns in the word bank.")> _
    Public Property WordBankColumns() As String
        Get
            Return _wordBankColumns
        End Get
        Set(ByVal Value As String)
            _wordBankColumns = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Border"), PropertyOrder(7), Description("Expand to view the border options.")> _
    Public Property WBBorder() As CBorderProperties
        Get
            Return _wBBorder
        End Get
        Set(ByVal Value As CBorderProperties)
            ' Replacing the group fires nothing. The activities wire the events of the group
            ' created with this object, so a replacement is not wired.
            _wBBorder = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the group inside the activity's open Property element: one Property record (Name,
    ''' Type, Value) per option, with the records of WBBorder nested in place of its Value. The
    ''' activity loaders read the records three levels deep and match them by Name.
    ''' </summary>
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As System.Xml.XmlTextWriter)
        Try
            MUtilities.SaveProperties(objXMLTextWriter, Me)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
