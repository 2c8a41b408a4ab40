' Keeps an ordered list of CNumber objects on top of CollectionBase, with adding, removing by
' position and reading by index. Each of these catches any exception and hands it, with the module
' name, to MExceptionHandler.HandleException rather than letting it reach the caller.
Imports System.Collections.CollectionBase

Public Class CNumberCollection
    Inherits CollectionBase

    Private m_strModuleName As String = "CNumberCollection"

#Region "Methods"
    Public Sub Add(ByVal Number As CNumber)
        Try
            Me.List.Add(Number)
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Public Sub Remove(ByVal index As Integer)
        Try
            ' Check to see if there is a Number at the supplied index.
            If (index > Me.Count - 1) Or (index < 0) Then
                ' An index out of range, such as 3 in a list of three items, only shows this
                ' message; nothing is removed and nothing is thrown.
                MessageBox.Show("Index not valid!")
            Else
                Me.List.RemoveAt(index)
            End If
        Catch ex As Exception
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try
    End Sub

    Default Public ReadOnly Property Item(ByVal index As Integer) As CNumber
        Get
            Try
                Return CType(Me.List(index), CNumber)
            Catch ex As Exception
                MExceptionHandler.HandleException(m_strModuleName, ex)
            End Try
            ' Reached only after the lookup or cast failed and was handled, so a bad index gives
            ' the caller Nothing.
            Return Nothing
        End Get
    End Property

#End Region

End Class
