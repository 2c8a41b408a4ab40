''' <summary>
''' Adds grid placement and content to the CShapeBase shape: a label collection, row and column
''' numbers, a base index and a blank flag. Each new cell gets its own empty label collection. The
''' constructors fill either just the grid position, or the size, offset and position together.
''' </summary>
Public Class CCell
    Inherits CShapeBase
    'Property methods
    Private _objLabels As New CLabelCollection
    Private _intRowNumber As Integer
    Private _intColNumber As Integer
    Private _intBaseIndex As Integer
    ''' <summary>
    ''' Cells start non-blank unless a caller sets this flag.
    ''' </summary>
    Private _blnBlank As Boolean = False

    Public Property Labels() As CLabelCollection
        Get
            Return Me._objLabels
        End Get
        Set(ByVal value As CLabelCollection)
            Me._objLabels = value
        End Set
    End Property
    Public Property RowNumber() As Integer
        Get
            Return Me._intRowNumber
        End Get
        Set(ByVal value As Integer)
            Me._intRowNumber = value
        End Set
    End Property
    Public Property ColNumber() As Integer
        Get
            Return Me._intColNumber
        End Get
        Set(ByVal value As Integer)
            Me._intColNumber = value
        End Set
    End Property
    Public Property BaseIndex() As Integer
        Get
            Return Me._intBaseIndex
        End Get
        Set(ByVal value As Integer)
            Me._intBaseIndex = value
        End Set
    End Property
    Public Property Blank() As Boolean
        Get
            Return Me._blnBlank
        End Get
        Set(ByVal value As Boolean)
            Me._blnBlank = value
        End Set
    End Property


    Public Sub New()
    End Sub

    ''' <summary>
    ''' The column comes first, then the row, which is the reverse of the order in which the fields
    ''' are declared.
    ''' </summary>
    Public Sub New(ByVal intColNumber As Integer, ByVal intRowNumber As Integer)
        ColNumber = intColNumber
        RowNumber = intRowNumber
    End Sub

    Public Sub New(ByVal intWidth As Integer, ByVal intHeight As Integer, ByVal intLeft As Integer, ByVal intTop As Integer, ByVal intColNumber As Integer, ByVal intRowNumber As Integer)
        ' Size and offset are set through members of the base type before the grid position. In
        ' the six-argument form, the column and row are the last two arguments.
        Width = intWidth
        Height = intHeight
        Left = intLeft
        Top = intTop
        ColNumber = intColNumber
        RowNumber = intRowNumber
    End Sub
End Class
