' Describes one page of text: its lines, the font and color to draw them in, and a position and
' size held as Single values. It also keeps both lines and pages in ordered lists reachable by
' position or key. A new page builds its line list at once and asks MUtilities.GetGenericFont(12)
' for its font. The four layout getters never report a negative value, while their setters store
' whatever they are given. Both collections follow the same add, remove and lookup rules, and they
' report failures to the shared handler rather than throwing.
Imports System.Drawing

Public Class CTextPage : Inherits CObjectBase
    ''' <summary>
    ''' Module name handed to the exception handler so that failures can be traced to this class.
    ''' </summary>
    Private m_strModuleName As String = "CTextPage"
    ''' <summary>
    ''' Created with the page, so TextLines can be used at once unless a caller replaces it with
    ''' Nothing.
    ''' </summary>
    Private _objTextLines As New CTextLineCollection
    ''' <summary>
    ''' Stays Nothing until the constructor sets it, and remains Nothing if that call fails.
    ''' </summary>
    Private _objFont As Font
    Private _objFontColor As Color = Color.Black
    ''' <summary>
    ''' Raw layout values. The properties below clamp negatives to zero only when the value is read.
    ''' </summary>
    Private _sngLeft As Single = 0
    Private _sngTop As Single = 0
    Private _sngWidth As Single = 0
    Private _sngHeight As Single = 0
    Public Sub New()
        Try
            ' If the font call throws, the handler reports it and the page is still built, but
            ' with no font.
            Font = MUtilities.GetGenericFont(12)
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Property TextLines() As CTextLineCollection
        Get
            Return _objTextLines
        End Get
        Set(ByVal value As CTextLineCollection)
            _objTextLines = value
        End Set
    End Property
    Public Property Font() As Font
        Get
            Return _objFont
        End Get
        Set(ByVal value As Font)
            _objFont = value
        End Set
    End Property
    Public Property FontColor() As Color
        Get
            Return _objFontColor
        End Get
        Set(ByVal value As Color)
            _objFontColor = value
        End Set
    End Property
    Public Property Width() As Single
        Get
            ' Negative widths read as 0: after Width = -4 this returns 0, and the field keeps -4
            ' until it is set again.
            If _sngWidth < 0 Then
                Return 0
            Else
                Return _sngWidth
            End If
        End Get
        Set(ByVal value As Single)
            _sngWidth = value
        End Set
    End Property
    Public Property Height() As Single
        Get
            ' Same clamp as Width, so Height = -2.5 reads back as 0.
            If _sngHeight < 0 Then
                Return 0
            Else
                Return _sngHeight
            End If
        End Get
        Set(ByVal value As Single)
            _sngHeight = value
        End Set
    End Property
    Public Property Left() As Single
        Get
            ' A page set to Left = -10 reads as 0, so callers never see a negative coordinate.
            If _sngLeft < 0 Then
                Return 0
            Else
                Return _sngLeft
            End If
        End Get
        Set(ByVal value As Single)
            _sngLeft = value
        End Set
    End Property
    Public Property Top() As Single
        Get
            ' Top clamps the same way, and zero and positive values pass through unchanged.
            If _sngTop < 0 Then
                Return 0
            Else
                Return _sngTop
            End If
        End Get
        Set(ByVal value As Single)
            _sngTop = value
        End Set
    End Property
End Class
Public Class CTextLineCollection : Inherits CollectionBase
    Private m_strModuleName As String = "CTextLineCollection"
    Public Sub Add(ByVal TextLine As CTextLine)
        Try
            List.Add(TextLine)
            ' Index is Count - 1 after the add, so the third line added to a fresh list gets Index
            ' 2. If the add throws, for example because CollectionBase refuses Nothing, Index is
            ' never set.
            TextLine.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Add(ByVal TextLine As CTextLine, ByVal strKey As String)
        Try
            List.Add(TextLine)
            ' The key is assigned only after the line is in the list, so a failed add leaves the
            ' line's key untouched. Duplicate keys are accepted.
            TextLine.Key = strKey
            TextLine.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Remove(ByVal index As Integer)
        Try
            ' Bad positions show a message box rather than throwing. Valid removals shift later
            ' lines down one place without changing their Index.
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
                ' An empty or Nothing key skips the search, and a key with no match does nothing.
                For Each objObject As Object In Me
                    Dim TextLine As CTextLine = objObject
                    If TextLine.Key = strKey Then
                        ' This removes at the line's current place in the list, not at its
                        ' stored Index.
                        intIndex = List.IndexOf(TextLine)
                        If (intIndex > (Count - 1) Or intIndex < 0) Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intIndex)
                        End If
                        ' The loop must stop here, because the list changed under the For Each and
                        ' continuing would make its enumerator throw.
                        Exit For
                    End If
                Next
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    ' Indexer for CTextLineCollection collection.
    Default Public ReadOnly Property Item(ByVal index As Integer) As CTextLine
        Get
            Try
                ' Out-of-range positions are caught and reported, after which the getter returns
                ' Nothing.
                Return CType(List.Item(index), CTextLine)
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As CTextLine
        Get
            Try
                ' Returns the first line whose key matches, so later lines sharing that key are
                ' reachable only by position.
                If strKey <> vbNullString Then
                    For Each objObject As Object In Me
                        Dim TextLine As CTextLine = objObject
                        If TextLine.Key = strKey Then
                            Return TextLine
                        End If
                    Next
                End If
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
End Class
''' <summary>
''' The same rules as the line collection apply to pages: Index is set only on add and is not
''' renumbered, and keyed calls use the page's current place in the list.
''' </summary>
Public Class CTextPageCollection : Inherits CollectionBase
    Private m_strModuleName As String = "CTextPageCollection"
    Public Sub Add(ByVal TextPage As CTextPage)
        Try
            List.Add(TextPage)
            ' A page added to an empty list gets Index 0, and the next one gets 1.
            TextPage.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Add(ByVal TextPage As CTextPage, ByVal strKey As String)
        Try
            List.Add(TextPage)
            TextPage.Key = strKey
            TextPage.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Remove(ByVal index As Integer)
        Try
            If (index > (Count - 1) Or index < 0) Then
                ' Invalid positions are reported with a message box and the list is left
                ' unchanged.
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
                For Each objObject As Object In Me
                    Dim TextPage As CTextPage = objObject
                    If TextPage.Key = strKey Then
                        ' As with lines, removal uses the current place in the list and stops
                        ' at the first matching key.
                        intIndex = List.IndexOf(TextPage)
                        If (intIndex > (Count - 1) Or intIndex < 0) Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intIndex)
                        End If
                        Exit For
                    End If
                Next
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    ' Indexer for CTextPageCollection collection.
    Default Public ReadOnly Property Item(ByVal index As Integer) As CTextPage
        Get
            Try
                ' A bad position is reported and Nothing is returned.
                Return CType(List.Item(index), CTextPage)
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As CTextPage
        Get
            Try
                ' Empty keys and unmatched keys both return Nothing.
                If strKey <> vbNullString Then
                    For Each objObject As Object In Me
                        Dim TextPage As CTextPage = objObject
                        If TextPage.Key = strKey Then
                            Return TextPage
                        End If
                    Next
                End If
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
End Class
