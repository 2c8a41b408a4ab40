' Holds display settings for parts of a generated worksheet (coordinates, grid lines, decoder key,
' clues) as objects whose public string properties are edited in a property grid, with attributes
' supplying each entry's label, order, editor and converter. Each font or color is kept twice: as
' text shown in the grid and as a hidden Font or Color object for code that draws. The string
' setter is what keeps the two in step. After a change, setters call FireDocumentRefresh or
' FireDocumentGenerate, both inherited from CPropertiesBase, and each setter fixes which one it
' uses. Hidden properties set directly call neither.
Option Strict On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.Security.Permissions
Imports PropGridX
Imports System.Windows.Forms

''' <summary>
''' The class-level Description prompts the user to expand the entry; Visible, Font and Font Color
''' appear in that order because of their PropertyOrder values 0 to 2.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(OptionsConverter)), Description("Expand to view the coordinates options.")> Public Class CCoordinatesProperties
    Inherits CPropertiesBase


    'Property fields
    Dim m_strModuleName As String = "CCoordinatesProperties" 'Module name for displaying and logging

    ''' <summary>
    ''' Visibility is kept as text, "Yes" by default, not as a Boolean, and the setter stores
    ''' whatever string it is given.
    ''' </summary>
    Dim _visible As String = "Yes"
    ''' <summary>
    ''' The string default and the Font default come from two separate helper calls with the same
    ''' size argument 10, so they start consistent only as far as those two helpers agree.
    ''' </summary>
    Dim _font As String = MUtilities.GetDefaultWorksheetFontString(10)
    Dim _myFont As Font = MUtilities.GetDefaultWorksheetFont(10)
    Dim _color As String = "Black"
    Dim _myColor As Color = Color.Black

    ''' <summary>
    ''' Unlike the font and color setters, this one does no validation and calls
    ''' FireDocumentGenerate rather than FireDocumentRefresh; it fires again even when the new value
    ''' equals the current one.
    ''' </summary>
    <PropGridX.DisplayName("Visible"), TypeConverter(GetType(YesNoConverter)), Description("Indicates whether the coordinates are visible."), PropGridX.PropertyOrder(0)> Public Property CoordinatesVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal value As String)
            _visible = value
            FireDocumentGenerate()
        End Set
    End Property
    ''' <summary>
    ''' Text form of the font shown in the grid; reads return the string rebuilt from the parsed
    ''' Font, not necessarily the exact text last assigned.
    ''' </summary>
    <PropGridX.DisplayName("Font"), PropGridX.PropertyOrder(1), Editor(GetType(EditorFont), GetType(UITypeEditor)), Description("The font used to display the coordinates. Press the ellipsis button to display the font selection dialog.")> Public Property CoordinatesFont() As String
        Get
            Return _font
        End Get
        Set(ByVal value As String)
            ' Text that fails IsValidFont is ignored silently: neither field changes and no event
            ' fires, so the grid keeps showing the previous font.
            If MUtilities.IsValidFont(value) = True Then
                MyCoordinatesFont = MUtilities.GetFontFromShortString(value)
                ' Order matters: the Font is parsed first and the stored string is regenerated
                ' from it, so the text is normalized by the round trip through
                ' GetShortStringFromFont; swapping these steps would store the raw input instead.
                _font = MUtilities.GetShortStringFromFont(MyCoordinatesFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid; assigning here replaces only the Font object, leaves the string
    ''' returned by CoordinatesFont unchanged and fires no event.
    ''' </summary>
    <Browsable(False)> Public Property MyCoordinatesFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property
    <PropGridX.DisplayName("Font Color"), PropGridX.PropertyOrder(2), Editor(GetType(EditorColor), GetType(UITypeEditor)), Description("The color used to display the coordinates text. Press the ellipsis button to display the color selection dialog.")> Public Property CoordinatesColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            ' A valid name is kept as entered and then converted, e.g. "Black" passes
            ' IsValidColor, is stored as "Black", and MyCoordinatesColor becomes
            ' GetColorFromString("Black"); text that fails the check leaves both fields and the
            ' document untouched.
            If MUtilities.IsValidColor(value) = True Then
                ' Unlike the font setter, the raw input is stored rather than a string rebuilt
                ' from the converted value, so the grid shows the color text exactly as typed.
                _color = Value
                MyCoordinatesColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hidden Color counterpart of CoordinatesColor; setting it directly does not update the string
    ''' and fires no event.
    ''' </summary>
    <Browsable(False)> Public Property MyCoordinatesColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property
End Class

''' <summary>
''' Grid-line settings without a visibility switch: only Color at order 0 and Width at order 1, both
''' ending in FireDocumentRefresh.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(OptionsConverter)), Description("Expand to view the grid line options.")> Public Class CGridLineProperties
    Inherits CPropertiesBase


    'Property fields
    Dim m_strModuleName As String = "CGridLineProperties" 'Module name for displaying and logging

    ''' <summary>
    ''' Width is held as a string, "1" by default, and this class never parses it as a number.
    ''' </summary>
    Dim _width As String = "1"
    Dim _color As String = "Black"
    Dim _myColor As Color = Color.Black

    <PropGridX.DisplayName("Color"), PropGridX.PropertyOrder(0), Editor(GetType(EditorColor), GetType(UITypeEditor)), Description("The color used to display the grid lines. Press the ellipsis button to display the color selection dialog.")> Public Property GridLineColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(value) = True Then
                _color = Value
                MyGridlineColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyGridlineColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property
    ''' <summary>
    ''' The setter stores the value unchecked and fires FireDocumentRefresh even when the value is
    ''' unchanged; any limit on values comes from the LineWidthConverter attribute, not from this
    ''' setter.
    ''' </summary>
    <PropGridX.DisplayName("Width"), PropGridX.PropertyOrder(1), TypeConverter(GetType(LineWidthConverter)), Description("Determines the width of the grid lines.")> Public Property GridLineWidth() As String
        Get
            Return _width
        End Get
        Set(ByVal Value As String)
            _width = Value
            FireDocumentRefresh()
        End Set
    End Property
End Class

''' <summary>
''' Decoder key settings; font and color follow the same validate, convert and refresh pattern as
''' CCoordinatesProperties, here with red as the default color.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(OptionsConverter)), Description("Expand to view the decoder options.")> Public Class CDecoderProperties
    Inherits CPropertiesBase


    'Property fields
    Dim m_strModuleName As String = "CDecoderProperties" 'Module name for displaying and logging

    Dim _visible As String = "Yes"
    Dim _case As String = "UPPERCASE"
    Dim _font As String = MUtilities.GetDefaultWorksheetFontString(10)
    Dim _myFont As Font = MUtilities.GetDefaultWorksheetFont(10)
    Dim _color As String = "Red"
    Dim _myColor As Color = Color.Red
    Dim _type As String = "Alphabetic"
    ''' <summary>
    ''' Key and script default to two comma-separated lists of 26 single letters each; the class
    ''' stores them as plain strings and never splits, validates or compares them.
    ''' </summary>
    Dim _decoderKey As String = "a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z"
    Dim _decoderScript As String = "e,m,z,j,o,i,k,x,w,g,u,a,p,f,v,l,t,n,c,d,y,h,r,s,q,b"

    ''' <summary>
    ''' Here visibility goes through FireDocumentRefresh, whereas
    ''' CCoordinatesProperties.CoordinatesVisible uses FireDocumentGenerate.
    ''' </summary>
    <PropGridX.DisplayName("Visible"), PropGridX.PropertyOrder(0), TypeConverter(GetType(YesNoConverter)), Description("Indicates whether the decoder is visible.")> Public Property DecoderVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal value As String)
            _visible = value
            FireDocumentRefresh()
        End Set
    End Property
    <PropGridX.DisplayName("Key Font"), PropGridX.PropertyOrder(1), Editor(GetType(EditorFont), GetType(UITypeEditor)), Description("The font used to display the decoder key. Press the ellipsis button to display the font selection dialog.")> Public Property DecoderKeyFont() As String
        Get
            Return _font
        End Get
        Set(ByVal value As String)
            If MUtilities.IsValidFont(value) = True Then
                MyDecoderKeyFont = MUtilities.GetFontFromShortString(value)
                _font = MUtilities.GetShortStringFromFont(MyDecoderKeyFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyDecoderKeyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property
    <PropGridX.DisplayName("Key Color"), PropGridX.PropertyOrder(2), Editor(GetType(EditorColor), GetType(UITypeEditor)), Description("The color used to display the decoder key. Press the ellipsis button to display the color selection dialog.")> Public Property DecoderKeyColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(value) = True Then
                _color = Value
                MyDecoderKeyColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyDecoderKeyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property
    ''' <summary>
    ''' Case is stored as text, "UPPERCASE" by default, with no check in the setter; each assignment
    ''' triggers FireDocumentRefresh.
    ''' </summary>
    <PropGridX.DisplayName("Key Case"), PropGridX.PropertyOrder(3), TypeConverter(GetType(TextCaseConverter)), Description("Specifies the case the decoder key is displayed in.")> Public Property DecoderKeyCase() As String
        Get
            Return _case
        End Get
        Set(ByVal Value As String)
            _case = Value
            FireDocumentRefresh()
        End Set
    End Property
    ''' <summary>
    ''' Carries no DisplayName or PropertyOrder attribute, unlike its browsable siblings, and is the
    ''' only setter in this class that calls FireDocumentGenerate.
    ''' </summary>
    <TypeConverter(GetType(DecoderTypeConverter)), Description("Specifies the type of decoder.")> Public Property DecoderType() As String
        Get
            Return _type
        End Get
        Set(ByVal value As String)
            _type = value
            FireDocumentGenerate()
        End Set
    End Property
    ''' <summary>
    ''' Hidden from the grid and fires no event, so assigning a new script or key does not by itself
    ''' trigger a refresh or generate.
    ''' </summary>
    <Browsable(False)> Public Property DecoderScript() As String
        Get
            Return _decoderScript
        End Get
        Set(ByVal Value As String)
            _decoderScript = Value
        End Set
    End Property
    <Browsable(False)> Public Property DecoderKey() As String
        Get
            Return _decoderKey
        End Get
        Set(ByVal Value As String)
            _decoderKey = Value
        End Set
    End Property
End Class

''' <summary>
''' Clue text settings: a font and a color, each with the same validate, convert and
''' FireDocumentRefresh sequence as the other classes, ordered Font then Font Color.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(OptionsConverter)), Description("Expand to view the clues options.")> Public Class CCluesPropertiesC
    Inherits CPropertiesBase


    'Property fields
    Dim m_strModuleName As String = "CCluesPropertiesC" 'Module name for displaying and logging
   
    Dim _cluesFont As String = MUtilities.GetDefaultWorksheetFontString(10)
    Dim _myCluesFont As Font = MUtilities.GetDefaultWorksheetFont(10)
    Dim _cluesTextColor As String = "Black"
    Dim _myCluesTextColor As Color = Color.Black

    <PropGridX.DisplayName("Font"), EditorAttribute(GetType(EditorFont), GetType(System.Drawing.Design.UITypeEditor)), Description("The font used to display the clues. Press the ellipsis button to display the font selection dialog."), PropGridX.PropertyOrder(0)> Public Property CluesFont() As String
        Get
            Return _cluesFont
        End Get
        Set(ByVal Value As String)
            ' Same order as elsewhere: parse into MyCluesFont first, then store the string
            ' regenerated from it; input that fails IsValidFont leaves both fields and the
            ' document as they were.
            If MUtilities.IsValidFont(Value) = True Then
                MyCluesFont = MUtilities.GetFontFromShortString(Value)
                _cluesFont = MUtilities.GetShortStringFromFont(MyCluesFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyCluesFont() As Font
        Get
            Return _myCluesFont
        End Get
        Set(ByVal Value As Font)
            _myCluesFont = Value
        End Set
    End Property
    <PropGridX.DisplayName("Font Color"), EditorAttribute(GetType(EditorColor), GetType(System.Drawing.Design.UITypeEditor)), Description("The color used to display the clues text. Press the ellipsis button to display the color selection dialog."), PropGridX.PropertyOrder(1)> Public Property CluesColor() As String
        Get
            Return _cluesTextColor
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(Value) = True Then
                _cluesTextColor = Value
                MyCluesColor = MUtilities.GetColorFromString(_cluesTextColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    ''' <summary>
    ''' Hidden Color counterpart of CluesColor; a direct assignment leaves the CluesColor text
    ''' unchanged and fires no event.
    ''' </summary>
    <Browsable(False)> Public Property MyCluesColor() As Color
        Get
            Return _myCluesTextColor
        End Get
        Set(ByVal Value As Color)
            _myCluesTextColor = Value
        End Set
    End Property
End Class

''' <summary>
''' Decoder settings that drop the Type and Case entries and add a Solution Letters count; key font
''' and color behave as in CDecoderProperties and also default to red.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(OptionsConverter)), Description("Expand to view the decoder options.")> Public Class CDecoderPropertiesB
    Inherits CPropertiesBase


    'Property fields
    Dim m_strModuleName As String = "CDecoderPropertiesB" 'Module name for displaying and logging

    Dim _visible As String = "Yes"
    ''' <summary>
    ''' The solution count is kept as text, "5" by default, and is never parsed in this class.
    ''' </summary>
    Dim _solution As String = "5"
    Dim _font As String = MUtilities.GetDefaultWorksheetFontString(10)
    Dim _myFont As Font = MUtilities.GetDefaultWorksheetFont(10)
    Dim _color As String = "Red"
    Dim _myColor As Color = Color.Red
    Dim _decoderKey As String = "a,b,c,d,e,f,g,h,i,j,k,l,m,n,o,p,q,r,s,t,u,v,w,x,y,z"
    Dim _decoderScript As String = "e,m,z,j,o,i,k,x,w,g,u,a,p,f,v,l,t,n,c,d,y,h,r,s,q,b"

    <PropGridX.DisplayName("Visible"), PropGridX.PropertyOrder(0), TypeConverter(GetType(YesNoConverter)), Description("Indicates whether the decoder is visible.")> Public Property DecoderVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal value As String)
            _visible = value
            FireDocumentRefresh()
        End Set
    End Property
    ''' <summary>
    ''' Stored without checks; like DecoderType in CDecoderProperties, this setting calls
    ''' FireDocumentGenerate rather than FireDocumentRefresh.
    ''' </summary>
    <PropGridX.DisplayName("Solution Letters"), PropGridX.PropertyOrder(1), TypeConverter(GetType(SolutionTypeConverter)), Description("Specifies how many solution letters to show.")> Public Property DecoderSolution() As String
        Get
            Return _solution
        End Get
        Set(ByVal value As String)
            _solution = value
            FireDocumentGenerate()
        End Set
    End Property
    <PropGridX.DisplayName("Key Font"), PropGridX.PropertyOrder(2), Editor(GetType(EditorFont), GetType(UITypeEditor)), Description("The font used to display the decoder key. Press the ellipsis button to display the font selection dialog.")> Public Property DecoderKeyFont() As String
        Get
            Return _font
        End Get
        Set(ByVal value As String)
            If MUtilities.IsValidFont(value) = True Then
                MyDecoderKeyFont = MUtilities.GetFontFromShortString(value)
                _font = MUtilities.GetShortStringFromFont(MyDecoderKeyFont)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyDecoderKeyFont() As Font
        Get
            Return _myFont
        End Get
        Set(ByVal Value As Font)
            _myFont = Value
        End Set
    End Property
    <PropGridX.DisplayName("Key Color"), PropGridX.PropertyOrder(3), Editor(GetType(EditorColor), GetType(UITypeEditor)), Description("The color used to display the decoder key. Press the ellipsis button to display the color selection dialog.")> Public Property DecoderKeyColor() As String
        Get
            Return _color
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(value) = True Then
                _color = Value
                MyDecoderKeyColor = MUtilities.GetColorFromString(_color)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyDecoderKeyColor() As Color
        Get
            Return _myColor
        End Get
        Set(ByVal Value As Color)
            _myColor = Value
        End Set
    End Property
    <Browsable(False)> Public Property DecoderScript() As String
        Get
            Return _decoderScript
        End Get
        Set(ByVal Value As String)
            _decoderScript = Value
        End Set
    End Property
    ''' <summary>
    ''' Same default key and script lists as CDecoderProperties; hidden from the grid and setting
    ''' either fires no event.
    ''' </summary>
    <Browsable(False)> Public Property DecoderKey() As String
        Get
            Return _decoderKey
        End Get
        Set(ByVal Value As String)
            _decoderKey = Value
        End Set
    End Property
End Class

''' <summary>
''' Grid-line settings with a visibility switch placed ahead of Color and Width, which move to
''' orders 1 and 2.
''' </summary>
<System.ComponentModel.TypeConverter(GetType(OptionsConverter)), Description("Expand to view the grid line options.")> Public Class CGridLinePropertiesB
    Inherits CPropertiesBase


    'Property fields
    Dim m_strModuleName As String = "CGridLinePropertiesB" 'Module name for displaying and logging

    Dim _visible As String = "Yes"
    Dim _gridLineWidth As String = "1"
    Dim _gridLineColor As String = "Black"
    Dim _myGridLineColor As Color = Color.Black

    ''' <summary>
    ''' Uses YesNoExConverter instead of the YesNoConverter used by the other Visible properties;
    ''' the setter stores the value unchecked and fires FireDocumentRefresh.
    ''' </summary>
    <PropGridX.DisplayName("Visible"), PropGridX.PropertyOrder(0), TypeConverter(GetType(YesNoExConverter)), Description("Indicates whether the grid lines are visible.")> Public Property GridLinesVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal value As String)
            _visible = value
            FireDocumentRefresh()
        End Set
    End Property
    <PropGridX.DisplayName("Color"), PropGridX.PropertyOrder(1), Editor(GetType(EditorColor), GetType(UITypeEditor)), Description("The color used to display the grid lines. Press the ellipsis button to display the color selection dialog.")> Public Property GridLineColor() As String
        Get
            Return _gridLineColor
        End Get
        Set(ByVal Value As String)
            If MUtilities.IsValidColor(value) = True Then
                _gridLineColor = Value
                MyGridlineColor = MUtilities.GetColorFromString(_gridLineColor)
                FireDocumentRefresh()
            End If
        End Set
    End Property
    <Browsable(False)> Public Property MyGridlineColor() As Color
        Get
            Return _myGridLineColor
        End Get
        Set(ByVal Value As Color)
            _myGridLineColor = Value
        End Set
    End Property
    ''' <summary>
    ''' Behaves like CGridLineProperties.GridLineWidth: default "1", no validation, and a refresh on
    ''' every assignment, including one that repeats the current value.
    ''' </summary>
    <PropGridX.DisplayName("Width"), PropGridX.PropertyOrder(2), TypeConverter(GetType(LineWidthConverter)), Description("Determines the width of the grid lines.")> Public Property GridLineWidth() As String
        Get
            Return _gridLineWidth
        End Get
        Set(ByVal Value As String)
            _gridLineWidth = Value
            FireDocumentRefresh()
        End Set
    End Property
End Class
