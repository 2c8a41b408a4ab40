Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' The punctuation answer bank, which lists how many of each mark were removed. AddAnswerBank reads
''' these options on every layout, so each one redraws.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the answer bank options.")> _
Public Class CAnswerBankProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CAnswerBankProperties"

    Private _answerBankVisible As String = "Yes"
    Private _answerBankFont As String = GetDefaultWorksheetFontString(12)
    Private _myAnswerBankFont As Font = GetDefaultWorksheetFont(12)
    Private _answerBankColor As String = "Black"
    Private _myAnswerBankColor As Color = Color.Black
    Private _answerBankColumns As String = "3"
    Private _answerBankNumbered As String = "No"
    Private _wBBorder As New CBorderProperties

    <PropGridX.DisplayName("Visible"), PropertyOrder(0), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the answer bank is visible.")> _
    Public Property AnswerBankVisible() As String
        Get
            Return _answerBankVisible
        End Get
        Set(ByVal Value As String)
            _answerBankVisible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Font"), PropertyOrder(1), Editor(GetType(EditorFont), GetType(UITypeEditor)), _
    Description("The font used to display the answer bank. Press the ellipsis button to display the font selection dialog.")> _
    Public Property AnswerBankFont() As String
        Get
            Return _answerBankFont
        End Get
        Set(ByVal Value As String)
            If IsValidFont(Value) Then
                MyAnswerBankFont = GetFontFromShortString(Value)
                _answerBankFont = GetShortStringFromFont(MyAnswerBankFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyAnswerBankFont() As Font
        Get
            Return _myAnswerBankFont
        End Get
        Set(ByVal Value As Font)
            _myAnswerBankFont = Value
        End Set
    End Property

    <PropGridX.DisplayName("Font Color"), PropertyOrder(2), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the answer bank. Press the ellipsis button to display the color selection dialog.")> _
    Public Property AnswerBankColor() As String
        Get
            Return _answerBankColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _answerBankColor = Value
                MyAnswerBankColor = GetColorFromString(_answerBankColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyAnswerBankColor() As Color
        Get
            Return _myAnswerBankColor
        End Get
        Set(ByVal Value As Color)
            _myAnswerBankColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Columns"), PropertyOrder(3), TypeConverter(GetType(PageConverter)), _
    Description("Determines the number of columns in the answer bank.")> _
    Public Property AnswerBankColumns() As String
        Get
            Return _answerBankColumns
        End Get
        Set(ByVal Value As String)
            _answerBankColumns = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Numbered"), PropertyOrder(4), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the entries in the answer bank are numbered.")> _
    Public Property AnswerBankNumbered() As String
        Get
            Return _answerBankNumbered
        End Get
        Set(ByVal Value As String)
            _answerBankNumbered = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Border"), PropertyOrder(5), Description("Expand to view the border options.")> _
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
