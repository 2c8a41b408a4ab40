Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Hint letters for Crossword, Framework and Word Shapes. Both options are read by ProcessHints at
''' the end of each activity's layout, so they redraw rather than regenerate.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the hints options.")> _
Public Class CHintsProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHintsProperties"

    Private _hints As String = "No Hints"
    Private _hintColor As String = "Blue"
    ''' <summary>
    ''' Starts as the same colour _hintColor names; only the HintColor setter keeps the two in step
    ''' afterwards.
    ''' </summary>
    Private _myHintColor As Color = Color.Blue

    <PropGridX.DisplayName("Hints"), PropertyOrder(0), TypeConverter(GetType(HintsConverter)), _
    Description("Specifies how many letters are shown on the worksheet as hints.")> _
    Public Property Hints() As String
        Get
            Return _hints
        End Get
        Set(ByVal Value As String)
            ' Stored as given with no check here, unlike HintColor below.
            _hints = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayName("Color"), PropertyOrder(1), Editor(GetType(EditorColor), GetType(UITypeEditor)), _
    Description("The color used to display the hint letters. Press the ellipsis button to display the color selection dialog.")> _
    Public Property HintColor() As String
        Get
            Return _hintColor
        End Get
        Set(ByVal Value As String)
            ' A string IsValidColor rejects is dropped silently: the name, the Color and the
            ' display all stay as they were.
            If IsValidColor(Value) Then
                _hintColor = Value
                ' Set through MyHintColor so the parsed Color is stored before FireDocumentRefresh
                ' runs.
                MyHintColor = GetColorFromString(_hintColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hidden from the property grid. Setting it directly changes neither HintColor nor raises a
    ''' refresh, so the name and the Color can drift apart.
    ''' </summary>
    <Browsable(False)> _
    Public Property MyHintColor() As Color
        Get
            Return _myHintColor
        End Get
        Set(ByVal Value As Color)
            _myHintColor = Value
        End Set
    End Property

End Class
