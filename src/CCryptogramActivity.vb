' Holds the cryptogram activity's shared state and connects it to the property grid. The three
' property groups appear in the grid in the order given and carry the settings that layout,
' encoding and the bad word check read. ModifiedTextBlock, the page collections, DecoderTable and
' MyDecoder hold what the generate and layout steps produce for drawing. The constructor counts
' instances for default titles and subscribes to the groups' events.
<System.ComponentModel.TypeConverter(GetType(PropGridX.PropertiesDeluxeTypeConverter))> _
Partial Public Class CCryptogramActivity
    Inherits CTextActivity

    ''' <summary>
    ''' Passed to MExceptionHandler by every Catch in the class.
    ''' </summary>
    Private m_strModuleName As String = "CCryptogramActivity"

    Public ActivityDataTable As New CTable
    Public ActivityPageTables As New CTableCollection

    ''' <summary>
    ''' Receives the encoded text from EncodeText; layout and the bad word check read it.
    ''' </summary>
    Public ModifiedTextBlock As New CLabel
    Public TextPages As New CTextPageCollection
    Public ModifiedTextPages As New CTextPageCollection

    Public CutWordList As New CWordList

    ''' <summary>
    ''' Filled by AddDecoder; ActivityLayout subtracts its Height from the first page.
    ''' </summary>
    Private DecoderTable As New CTable

    ''' <summary>
    ''' Filled by CreateDecoder or LoadDecoder and read by EncodeText.
    ''' </summary>
    Public MyDecoder As New CDecoder

    Private _general As New CCryptogramProperties
    <PropGridX.PropertyOrder(0), PropGridX.DisplayName("General")> _
    Public Property General() As CCryptogramProperties
        Get
            Return _general
        End Get
        Set(ByVal Value As CCryptogramProperties)
            _general = Value
        End Set
    End Property

    Private _decoder As New CDecoderPropertiesB
    <PropGridX.PropertyOrder(1), PropGridX.DisplayName("Decoder")> _
    Public Property Decoder() As CDecoderPropertiesB
        Get
            Return _decoder
        End Get
        Set(ByVal Value As CDecoderPropertiesB)
            _decoder = Value
        End Set
    End Property

    Private _badWordChecker As New CBadWordCheckProperties
    <PropGridX.PropertyOrder(2), PropGridX.DisplayName("Bad Word Checker")> _
    Public Property BadWordChecker() As CBadWordCheckProperties
        Get
            Return _badWordChecker
        End Get
        Set(ByVal Value As CBadWordCheckProperties)
            _badWordChecker = Value
        End Set
    End Property

    ''' <summary>
    ''' Shared across instances, so it keeps rising for each activity created during the session.
    ''' </summary>
    Private Shared ActivityCount As Integer = 0

    Public Sub New()
        Try
            ActivityCount += 1
            ActivityName = "Cryptogram"

            ' The grid shows this instance's groups as soon as it is constructed.
            Display.PropertyGrid.SelectedObject = Me

            ' Now add handler for the DocumentRefresh event for all properties
            ' The DocumentRefresh event is called (guess what?) when a property
            ' changes in the grid, and tells us we may have to change other
            ' properties, enumerations, etc.
            AddHandler General.DocumentRefresh, AddressOf DocumentRefresh
            ' Handlers attach to the group objects present now; an object assigned later through a
            ' setter gets none of them.
            AddHandler General.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler Decoder.DocumentRefresh, AddressOf DocumentRefresh
            AddHandler Decoder.DocumentGenerate, AddressOf DocumentGenerate
            AddHandler BadWordChecker.CheckBadWords, AddressOf CheckBadWords
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
