Option Explicit On

''' <summary>
''' One printed page of an activity: its printable area (set by CActivity.AddPage), the header at
''' its top, the footer at its bottom and the work area between them, which the activity fills.
''' </summary>
Public Class CPage

    Inherits CShapeBase

    Private _intPageNumber As Integer = 0
    Private _objHeader As CHeader = New CHeader
    Private _objFooter As CFooter = New CFooter
    Private _objWorkArea As CTable = New CTable

    ''' <summary>
    ''' Zero-based: the first page is number 0 (its key in Pages is "page1"). The header keeps the
    ''' same number for its "Page n".
    ''' </summary>
    Public Property PageNumber() As Integer
        Get
            Return _intPageNumber
        End Get
        Set(ByVal Value As Integer)
            _intPageNumber = Value
            _objHeader.PageNumber = Value
        End Set
    End Property

    Public Property Header() As CHeader
        Get
            Return _objHeader
        End Get
        Set(ByVal Value As CHeader)
            _objHeader = Value
            _objHeader.PageNumber = _intPageNumber
        End Set
    End Property

    Public Property Footer() As CFooter
        Get
            Return _objFooter
        End Get
        Set(ByVal Value As CFooter)
            _objFooter = Value
        End Set
    End Property

    ''' <summary>
    ''' The body area between header and footer; CActivity.SetWorkArea sizes it.
    ''' </summary>
    Public Property WorkArea() As CTable
        Get
            Return _objWorkArea
        End Get
        Set(ByVal Value As CTable)
            _objWorkArea = Value
        End Set
    End Property

    Public Sub New()

    End Sub

    Public Sub New(ByVal intPageNumber As Integer)
        PageNumber = intPageNumber
    End Sub

End Class
