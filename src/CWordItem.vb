''' <summary>
''' A new item starts unselected, inactive and unplaced, with WordNumber 0.
''' </summary>
<Serializable()> Public Class CWordItem
    Inherits CObjectBase

    ''' <summary>
    ''' The string fields start as String.Empty, so they are not Nothing unless a caller assigns
    ''' Nothing.
    ''' </summary>
    Private _strWord As String = String.Empty
    ''' <summary>
    ''' Word and ModifiedWord are stored independently, so setting one never updates the other; a
    ''' caller that changes Word must refresh ModifiedWord itself.
    ''' </summary>
    Public Property Word() As String
        Get
            Return _strWord
        End Get
        Set(ByVal Value As String)
            ' The value is stored exactly as given, with no trimming, case change or check for
            ' Nothing.
            _strWord = Value
        End Set
    End Property

    Private _strModifiedWord As String = String.Empty
    Public Property ModifiedWord() As String
        Get
            Return _strModifiedWord
        End Get
        Set(ByVal Value As String)
            _strModifiedWord = Value
        End Set
    End Property

    Private _strClue As String = String.Empty
    ''' <summary>
    ''' Nothing here ties Clue to Word or checks that it has been filled in.
    ''' </summary>
    Public Property Clue() As String
        Get
            Return _strClue
        End Get
        Set(ByVal Value As String)
            _strClue = Value
        End Set
    End Property

    Private _blnSelected As Boolean = False
    ''' <summary>
    ''' Selected, Active and Placed are separate flags with no rule linking them here, so an item
    ''' can be Placed while Active stays False.
    ''' </summary>
    Public Property Selected() As Boolean
        Get
            Return _blnSelected
        End Get
        Set(ByVal Value As Boolean)
            _blnSelected = Value
        End Set
    End Property

    Private _blnActive As Boolean = False
    Public Property Active() As Boolean
        Get
            Return _blnActive
        End Get
        Set(ByVal Value As Boolean)
            _blnActive = Value
        End Set
    End Property

    Private _blnPlaced As Boolean = False
    Public Property Placed() As Boolean
        Get
            Return _blnPlaced
        End Get
        Set(ByVal Value As Boolean)
            _blnPlaced = Value
        End Set
    End Property

    Private _intWordNumber As Integer = 0
    ''' <summary>
    ''' Any Integer is accepted, including zero and negatives, and this class does not check that
    ''' numbers are unique across items.
    ''' </summary>
    Public Property WordNumber() As Integer
        Get
            Return _intWordNumber
        End Get
        Set(ByVal Value As Integer)
            _intWordNumber = Value
        End Set
    End Property

    ''' <summary>
    ''' Only the CObjectBase constructor runs here; the field initializers above supply every
    ''' starting value.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

End Class
