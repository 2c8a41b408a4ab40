Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Clue lists of the crossword. CCrosswordClues.LoadClues reads them on every layout, so each
''' option redraws. CluesVisible is read with GetBooleanFromYesNo.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the clues options.")> _
Public Class CCluesPropertiesB
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CCluesPropertiesB"

    Private _cluesVisible As String = "Yes"
    Private _cluesFont As String = GetDefaultWorksheetFontString(11)
    Private _myCluesFont As Font = GetDefaultWorksheetFont(11)
    Private _cluesColor As String = "Black"
    Private _myCluesColor As Color = Color.Black
    Private _headings As New CCluesHeadingsProperties

    <PropGridX.DisplayName("Visible"), PropertyOrder(0), TypeConverter(GetType(YesNoConverter)), _
    Description("Indicates whether the clues are visible.")> _
    Public Property CluesVisible() As String
        Get
            Return _cluesVisible
        End Get
        Set(ByVal Value As String)
            _cluesVisible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Font"), PropertyOrder(1), Editor(GetType(EditorFont), GetType(UITypeEditor)), _
    Description("The font used to display the clues. Press the ellipsis button to display the font selection dialog.")> _
    Public Property CluesFont() As String
        Get
            Return _cluesFont
        End Get
        Set(ByVal Value As String)
            If IsValidFont(Value) Then
                MyCluesFont = GetFontFromShortString(Value)
                _cluesFont = GetShortStringFromFont(MyCluesFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyCluesFont() As Font
        Get
            Return _myCluesFont
        End Get
        Set(ByVal Value As Font)
            _myCluesFont = Value
        End Set
    End Property

    <PropGridX.DisplayName("Font Color"), PropertyOrder(2), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the clues text. Press the ellipsis button to display the color selection dialog.")> _
    Public Property CluesColor() As String
        Get
            Return _cluesColor
        End Get
        Set(ByVal Value As String)
            If IsValidColor(Value) Then
                _cluesColor = Value
                MyCluesColor = GetColorFromString(_cluesColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    <Browsable(False)> _
    Public Property MyCluesColor() As Color
        Get
            Return _myCluesColor
        End Get
        Set(ByVal Value As Color)
            _myCluesColor = Value
        End Set
    End Property

    <PropGridX.DisplayName("Headings"), PropertyOrder(3), Description("Expand to view the headings options.")> _
    Public Property Headings() As CCluesHeadingsProperties
        Get
            Return _headings
        End Get
        Set(ByVal Value As CCluesHeadingsProperties)
            ' Replacing the group fires nothing. The activities wire the events of the group
            ' created with this object, so a replacement is not wired.
            _headings = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the group inside the activity's open Property element: one Property record (Name,
    ''' Type, Value) per option, with the records of Headings nested in place of its Value. The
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
