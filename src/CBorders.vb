''' <summary>
''' Holds border settings for a shape: an All flag, four per-side flags, a stroke width, a colour
''' and a visibility switch. Every property reads and writes its own field with no checks, so any
''' width, including zero or negative, is accepted. All is stored apart from Top, Left, Right and
''' Bottom. Setting it leaves the side flags unchanged, so code that reads these settings must
''' decide how to combine them.
''' </summary>
Public Class CBorders
    Private _blnAll, _blnTop, _blnLeft, _blnRight, _blnBottom As Boolean
    Private _sngWidth As Single
    Private _objColor As Color
    Private _blnVisible As Boolean

    Public Property All() As Boolean
        Get
            Return Me._blnAll
        End Get
        Set(ByVal value As Boolean)
            Me._blnAll = value
        End Set
    End Property
    Public Property Top() As Boolean
        Get
            Return Me._blnTop
        End Get
        Set(ByVal value As Boolean)
            Me._blnTop = value
        End Set
    End Property
    Public Property Left() As Boolean
        Get
            Return Me._blnLeft
        End Get
        Set(ByVal value As Boolean)
            Me._blnLeft = value
        End Set
    End Property
    Public Property Right() As Boolean
        Get
            Return Me._blnRight
        End Get
        Set(ByVal value As Boolean)
            Me._blnRight = value
        End Set
    End Property
    Public Property Bottom() As Boolean
        Get
            Return Me._blnBottom
        End Get
        Set(ByVal value As Boolean)
            Me._blnBottom = value
        End Set
    End Property
    Public Property Width() As Single
        Get
            Return Me._sngWidth
        End Get
        Set(ByVal value As Single)
            Me._sngWidth = value
        End Set
    End Property
    Public Property Color() As Color
        Get
            Return Me._objColor
        End Get
        Set(ByVal value As Color)
            Me._objColor = value
        End Set
    End Property
    Public Property Visible() As Boolean
        Get
            Return Me._blnVisible
        End Get
        Set(ByVal value As Boolean)
            Me._blnVisible = value
        End Set
    End Property


    ''' <summary>
    ''' Defaults are no sides flagged, a one-unit black border, and visible, so a new instance draws
    ''' nothing until a side or All is turned on.
    ''' </summary>
    Public Sub New()
        Me._blnAll = False
        Me._blnTop = False
        Me._blnLeft = False
        Me._blnRight = False
        Me._blnBottom = False
        Me._sngWidth = 1
        Me._objColor = Color.Black
        Me._blnVisible = True
    End Sub

End Class
