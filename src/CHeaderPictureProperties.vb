Imports System.ComponentModel
Imports System.Drawing.Design
Imports System.IO
Imports PropGridX

''' <summary>
''' The picture beside the first-page header text. The image itself is kept in Picture and saved
''' with the worksheet, so the picture file is needed only when it is chosen.
''' </summary>
<Description("Expand to view the picture options."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeaderPictureProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHeaderPictureProperties"

#Region "declarations"
    Dim _visible As String = "Yes"
    Dim _align As String = "Left"
    Dim _imagePath As String = String.Empty
    ''' <summary>
    ''' Nothing until a picture is chosen; the header then shows the program's default picture.
    ''' </summary>
    Dim _picture As Image = Nothing
#End Region

    <PropGridX.DisplayNameAttribute("Visible"), PropertyOrder(0), Description("Indicates whether the picture is visible."), TypeConverterAttribute(GetType(YesNoConverter))> Public Property PictureVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Alignment"), PropertyOrder(1), Description("Determines whether the picture is shown at the left or the right of the header."), TypeConverterAttribute(GetType(LeftRightConverter))> Public Property PictureAlign() As String
        Get
            Return _align
        End Get
        Set(ByVal Value As String)
            _align = Value
            FireDocumentRefresh()
        End Set
    End Property

    ''' <summary>
    ''' Setting a path of an existing file loads it into Picture. A file that is not a readable
    ''' picture raises an exception and leaves path and picture unchanged (the callers report it).
    ''' A path whose file no longer exists, as in a worksheet from another computer, is only
    ''' recorded: the picture saved with the worksheet follows it.
    ''' </summary>
    <PropGridX.DisplayNameAttribute("Picture File"), PropertyOrder(2), Description("The picture file shown in the header. Press the ellipsis button to select a picture."), EditorAttribute(GetType(OpenPictureDialog), GetType(UITypeEditor))> Public Property ImagePath() As String
        Get
            Return _imagePath
        End Get
        Set(ByVal Value As String)
            If Value <> String.Empty AndAlso File.Exists(Value) Then
                ' Read through memory so the file is not kept locked while the picture is shown.
                Picture = Image.FromStream(New MemoryStream(File.ReadAllBytes(Value)))
            End If
            _imagePath = Value
            FireDocumentRefresh()
        End Set
    End Property

    <Browsable(False)> Public Property Picture() As Image
        Get
            Return _picture
        End Get
        Set(ByVal Value As Image)
            _picture = Value
        End Set
    End Property

End Class
