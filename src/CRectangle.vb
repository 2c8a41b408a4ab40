' Holds a rectangle's active flag, color and line width, and keeps rectangles in a list that can
' be reached by position or by key. Adding stamps each rectangle with its position and an optional
' key. Removing leaves the other rectangles' Index values as they were. Each collection member
' reports its own exceptions to the shared handler instead of letting them reach the caller.
Imports System.Drawing

Public Class CRectangle : Inherits CShapeBase
    ''' <summary>
    ''' A new rectangle starts inactive, black and with a line width of 1.
    ''' </summary>
    Private _blnActive As Boolean = False
    Private _sngLineWidth As Single = 1
    Private _objColor As Color = Color.Black
    Public Property Active() As Boolean
        Get
            Return _blnActive
        End Get
        Set(ByVal value As Boolean)
            _blnActive = value
        End Set
    End Property
    Public Property Color() As Color
        Get
            Return _objColor
        End Get
        Set(ByVal value As Color)
            _objColor = value
        End Set
    End Property
    Public Property LineWidth() As Single
        Get
            Return _sngLineWidth
        End Get
        Set(ByVal value As Single)
            _sngLineWidth = value
        End Set
    End Property
End Class
Public Class CRectangleCollection : Inherits CollectionBase
    Private m_strModuleName As String = "CRectangleCollection"
    Public Sub Add(ByVal Rectangle As CRectangle)
        Try
            List.Add(Rectangle)
            ' Index is the position just filled: adding to a list of 2 makes Count 3 and Index 2.
            ' CollectionBase refuses Nothing, so in that case the failure is reported and no Index
            ' is set.
            Rectangle.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Add(ByVal Rectangle As CRectangle, ByVal strKey As String)
        Try
            List.Add(Rectangle)
            ' The key is set only once the add has succeeded, and duplicate keys are not checked.
            Rectangle.Key = strKey
            Rectangle.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Remove(ByVal index As Integer)
        Try
            ' A bad position shows a message instead of throwing. After a valid removal, later
            ' rectangles move down one place but keep their old Index.
            If (index > (Count - 1) Or index < 0) Then
                MessageBox.Show("Index not valid!")
            Else
                List.RemoveAt(index)
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Remove(ByVal strKey As String)
        Try
            Dim intIndex As Integer
            If strKey <> vbNullString Then
                ' An empty or Nothing key skips the search, and only the first rectangle with the
                ' key is removed.
                For Each objObject As Object In Me
                    Dim Rectangle As CRectangle = objObject
                    If Rectangle.Key = strKey Then
                        intIndex = List.IndexOf(Rectangle)
                        If (intIndex > (Count - 1) Or intIndex < 0) Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intIndex)
                        End If
                        ' Leaving at once is required, because the list has just changed and
                        ' advancing the For Each would throw.
                        Exit For
                    End If
                Next
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    ' Indexer for CRectangleCollection collection.
    Default Public ReadOnly Property Item(ByVal index As Integer) As CRectangle
        Get
            Try
                ' A bad position is caught and reported, and the getter then returns Nothing.
                Return CType(List.Item(index), CRectangle)
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As CRectangle
        Get
            Try
                ' Returns the first match, or Nothing when the key is empty or no rectangle has
                ' it.
                If strKey <> vbNullString Then
                    For Each objObject As Object In Me
                        Dim Rectangle As CRectangle = objObject
                        If Rectangle.Key = strKey Then
                            Return Rectangle
                        End If
                    Next
                End If
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
End Class
