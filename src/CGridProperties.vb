Option Strict On
Option Explicit On

Imports System.ComponentModel
Imports System.Drawing.Design
Imports PropGridX

''' <summary>
''' Size and shape of the word search grid. The rows, columns and shape are read when the grid is
''' created, so they regenerate; the square size goes through ChangeSquareSize, which also sets the
''' letter font and regenerates.
''' </summary>
<TypeConverter(GetType(OptionsConverter)), Description("Expand to view the grid options.")> _
Public Class CGridProperties
    Inherits CPropertiesBase
    Private m_strModuleName As String = "CGridProperties"

    Private _gridRows As String = "15"
    Private _gridColumns As String = "15"
    Private _gridShapes As String = "Rectangle"
    Private _gridSquareSize As String = "12"
    Private _gridLines As New CGridLinePropertiesB

    <PropGridX.DisplayName("Rows"), PropertyOrder(0), TypeConverter(GetType(GridSizeConverter)), _
    Description("Determines the number of rows in the grid.")> _
    Public Property GridRows() As String
        Get
            Return _gridRows
        End Get
        Set(ByVal Value As String)
            _gridRows = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Columns"), PropertyOrder(1), TypeConverter(GetType(GridSizeConverter)), _
    Description("Determines the number of columns in the grid.")> _
    Public Property GridColumns() As String
        Get
            Return _gridColumns
        End Get
        Set(ByVal Value As String)
            _gridColumns = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Shape"), PropertyOrder(2), TypeConverter(GetType(GridShapeConverter)), _
    Description("Specifies the shape of the grid.")> _
    Public Property GridShapes() As String
        Get
            Return _gridShapes
        End Get
        Set(ByVal Value As String)
            _gridShapes = Value
            FireDocumentGenerate()
        End Set
    End Property

    <PropGridX.DisplayName("Square Size"), PropertyOrder(3), TypeConverter(GetType(SquareSizeConverter)), _
    Description("Specifies the size of the grid squares.")> _
    Public Property GridSquareSize() As String
        Get
            Return _gridSquareSize
        End Get
        Set(ByVal Value As String)
            _gridSquareSize = Value
            ' Like SquareSize of the other grids, the size goes to ChangeSquareSize as a Single; the
            ' activity resizes the letter and coordinate fonts and regenerates.
            FireChangeSquareSize(CSng(_gridSquareSize))
        End Set
    End Property

    <PropGridX.DisplayName("Grid Lines"), PropertyOrder(4), Description("Expand to view the grid line options.")> _
    Public Property GridLines() As CGridLinePropertiesB
        Get
            Return _gridLines
        End Get
        Set(ByVal Value As CGridLinePropertiesB)
            ' Replacing the group fires nothing. The activities wire the events of the group
            ' created with this object, so a replacement is not wired.
            _gridLines = Value
        End Set
    End Property

    ''' <summary>
    ''' Writes the group inside the activity's open Property element: one Property record (Name,
    ''' Type, Value) per option, with the records of GridLines nested in place of its Value. The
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
