''' <summary>
''' Holds the contents of a table-like shape as separate, initially empty collections of rows,
''' columns, cells, labels, capsules and rectangles, plus an ActualHeight value, on top of
''' CShapeBase. Each collection can be swapped out wholesale through its property setter. The
''' four-argument constructor sets Top, Left, Height and Width in turn, and hands any exception to
''' MExceptionHandler under this class's module name.
''' </summary>
<Serializable()> Public Class CTable
    Inherits CShapeBase

    ''' <summary>
    ''' Passed to MExceptionHandler so that errors raised here are reported under this class's name.
    ''' </summary>
    Private m_strModuleName As String = "CTable"

    ''' <summary>
    ''' Each collection is created with the object, so these properties return a usable collection
    ''' until a setter assigns something else, including Nothing.
    ''' </summary>
    Private _objRows As CRowCollection = New CRowCollection
    Private _objColumns As CColumnCollection = New CColumnCollection
    Private _objCells As CCellCollection = New CCellCollection
    Private _objLabels As CLabelCollection = New CLabelCollection
    Private _objCapsules As CCapsuleCollection = New CCapsuleCollection
    Private _objRectangles As CRectangleCollection = New CRectangleCollection

    ''' <summary>
    ''' Kept apart from Height; no code here computes it, so it stays 0 until a caller assigns it.
    ''' </summary>
    Private _sngActualHeight As Single

#Region "Properties"

    Public Property Cells() As CCellCollection
        Get
            Return _objCells
        End Get
        Set(ByVal Value As CCellCollection)
            _objCells = Value
        End Set
    End Property

    Public Property Rows() As CRowCollection
        Get
            Return _objRows
        End Get
        Set(ByVal Value As CRowCollection)
            _objRows = Value
        End Set
    End Property

    Public Property Columns() As CColumnCollection
        Get
            Return _objColumns
        End Get
        Set(ByVal Value As CColumnCollection)
            _objColumns = Value
        End Set
    End Property

    Public Property Labels() As CLabelCollection
        Get
            Return _objLabels
        End Get
        Set(ByVal Value As CLabelCollection)
            _objLabels = Value
        End Set
    End Property

    Public Property Capsules() As CCapsuleCollection
        Get
            Return _objCapsules
        End Get
        Set(ByVal Value As CCapsuleCollection)
            _objCapsules = Value
        End Set
    End Property

    Public Property Rectangles() As CRectangleCollection
        Get
            Return _objRectangles
        End Get
        Set(ByVal Value As CRectangleCollection)
            _objRectangles = Value
        End Set
    End Property

    Public Property ActualHeight() As Single
        Get
            Return _sngActualHeight
        End Get
        Set(ByVal Value As Single)
            _sngActualHeight = Value
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Leaves every collection empty and ActualHeight at 0; position and size come from the base
    ''' constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal intTop As Integer, ByVal intLeft As Integer, _
                ByVal intHeight As Integer, ByVal intWidth As Integer)
        ' If an assignment throws, the ones after it are skipped and the exception goes to the
        ' handler rather than being rethrown by this Catch.
        Try
            ' Parameters arrive as top, left, height, width, which differs from the usual left/top
            ' order, so callers must match it.
            Top = intTop : Left = intLeft
            Height = intHeight
            Width = intWidth
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
