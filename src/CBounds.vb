''' <summary>
''' Holds an integer width and height, both zero after construction, with setters that accept any
''' integer, including negatives. The Serializable attribute lets formatter-based serializers
''' include both fields.
''' </summary>
<Serializable()> _
    Public Class CBounds
        'Property Methods
        Private _intWidth As Integer
        Private _intHeight As Integer

        Public Property Width() As Integer
            Get
                Return Me._intWidth
            End Get
            Set(ByVal value As Integer)
                Me._intWidth = value
            End Set
        End Property
        Public Property Height() As Integer
            Get
                Return Me._intHeight
            End Get
            Set(ByVal value As Integer)
                Me._intHeight = value
            End Set
        End Property


        Public Sub New()
            Me._intWidth = 0
            Me._intHeight = 0
        End Sub
    End Class
