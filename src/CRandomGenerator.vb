Option Strict Off

''' <summary>
''' Random orders for word lists, jumbles, decoders and word banks.
''' </summary>
Public Class CRandomGenerator

    Private m_strModuleName As String = "CRandomGenerator"

    ''' <summary>
    ''' One generator for every instance: activities create many instances in quick succession,
    ''' and generators seeded from the clock at the same moment would repeat each other.
    ''' </summary>
    Private Shared m_objRandom As New Random

    ''' <summary>
    ''' Fills the already sized array with a random order of 0 to Length - 1, each number once.
    ''' An empty or missing array is left alone.
    ''' </summary>
    Public Sub RandomNumbers(ByRef intNumbers() As Integer)
        Try
            If intNumbers Is Nothing Then Exit Sub
            SyncLock m_objRandom
                For intIndex As Integer = 0 To intNumbers.Length - 1
                    ' Inside-out shuffle: place the next number at a random earlier slot and move
                    ' that slot's number to the end.
                    Dim intSwap As Integer = m_objRandom.Next(intIndex + 1)
                    intNumbers(intIndex) = intNumbers(intSwap)
                    intNumbers(intSwap) = intIndex
                Next
            End SyncLock
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

End Class
