Imports System.ComponentModel
Imports System.Xml
Imports PropGridX

''' <summary>
''' Options of the first-page header: title, instructions, quotation, fields, picture, the line under
''' it and the answer-key stamp. CHeader.UpdatePrimary lays the header out from these. All groups are
''' created with this object, so none starts as Nothing.
''' </summary>
<Description("Expand to view the options for the header on the first page."), TypeConverterAttribute(GetType(OptionsConverter))> Public Class CHeaderFirstPageProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CHeaderFirstPageProperties"

#Region "declarations"
    Dim _visible As String = "Yes"
    Dim _answerKeyImage As String = "Yes"
    Dim _title As New CHeaderTitleProperties
    Dim _instructions As New CHeaderInstructionsProperties
    Dim _quotation As New CHeaderQuotationProperties
    Dim _fields As New CHeaderFieldsProperties
    Dim _picture As New CHeaderPictureProperties
    Dim _lines As New CHeaderLineProperties
#End Region

    ''' <summary>
    ''' "No" hides the whole header and gives its space to the work area.
    ''' </summary>
    <PropGridX.DisplayNameAttribute("Visible"), PropertyOrder(0), Description("Indicates whether the header is visible."), TypeConverterAttribute(GetType(YesNoConverter))> Public Property HeaderVisible() As String
        Get
            Return _visible
        End Get
        Set(ByVal Value As String)
            _visible = Value
            FireDocumentRefresh()
        End Set
    End Property

    ''' <summary>
    ''' The stamp is drawn only while the answer key is shown or printed.
    ''' </summary>
    <PropGridX.DisplayNameAttribute("Answer Key Image"), PropertyOrder(1), Description("Indicates whether an answer key image is shown in the header of the answer key."), TypeConverterAttribute(GetType(YesNoConverter))> Public Property AnswerKeyImage() As String
        Get
            Return _answerKeyImage
        End Get
        Set(ByVal Value As String)
            _answerKeyImage = Value
            FireDocumentRefresh()
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Title"), PropertyOrder(2), Description("Expand to view the title options.")> Public Property Title() As CHeaderTitleProperties
        Get
            Return _title
        End Get
        Set(ByVal Value As CHeaderTitleProperties)
            _title = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Instructions"), PropertyOrder(3), Description("Expand to view the instructions options.")> Public Property Instructions() As CHeaderInstructionsProperties
        Get
            Return _instructions
        End Get
        Set(ByVal Value As CHeaderInstructionsProperties)
            _instructions = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Quotation"), PropertyOrder(4), Description("Expand to view the quotation options.")> Public Property Quotation() As CHeaderQuotationProperties
        Get
            Return _quotation
        End Get
        Set(ByVal Value As CHeaderQuotationProperties)
            _quotation = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Fields"), PropertyOrder(5), Description("Expand to view the options for the text fields of the header.")> Public Property Fields() As CHeaderFieldsProperties
        Get
            Return _fields
        End Get
        Set(ByVal Value As CHeaderFieldsProperties)
            _fields = Value
        End Set
    End Property

    <PropGridX.DisplayNameAttribute("Picture"), PropertyOrder(6), Description("Expand to view the picture options.")> Public Property HeaderPicture() As CHeaderPictureProperties
        Get
            Return _picture
        End Get
        Set(ByVal Value As CHeaderPictureProperties)
            _picture = Value
        End Set
    End Property

    ''' <summary>
    ''' Named Lines here but Line in the other header and footer groups; the loaders accept both
    ''' LinesVisible and LineVisible.
    ''' </summary>
    <PropGridX.DisplayNameAttribute("Line"), PropertyOrder(7), Description("Expand to view the options for the line under the header.")> Public Property Lines() As CHeaderLineProperties
        Get
            Return _lines
        End Get
        Set(ByVal Value As CHeaderLineProperties)
            _lines = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the header settings as nested Property records (Name, Type, Value) for the Header
    ''' section, which CActivity reads three levels deep. The picture is written as text.
    ''' </summary>
    Public Sub SavePropertiesEx(ByVal objXMLTextWriter As XmlTextWriter)
        MUtilities.SaveProperties(objXMLTextWriter, Me)
    End Sub

End Class
