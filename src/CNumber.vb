''' <summary>
''' Holds a pair of 64-bit integers as Number1 and Number2, each a plain read/write property over a
''' private field that starts at zero and accepts any Int64 without checks.
''' </summary>
Public Class CNumber
    Dim _lngNumber1 As Int64
    Dim _lngNumber2 As Int64

#Region "Properties"
    Public Property Number1() As Int64
        Get
            Return _lngNumber1
        End Get
        Set(ByVal Value As Int64)
            _lngNumber1 = Value
        End Set
    End Property

    Public Property Number2() As Int64
        Get
            Return _lngNumber2
        End Get
        Set(ByVal Value As Int64)
            _lngNumber2 = Value
        End Set
    End Property



#End Region


End Class
