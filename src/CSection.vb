''' <summary>
''' Describes a section shape that owns a table collection, and keeps sections in a list reachable
''' by position or key. The second constructor takes its values in the order top, left, height,
''' width, so New(10, 20, 100, 200) gives Top 10, Left 20, Height 100 and Width 200. The section is
''' marked Serializable, so the objects it holds, including its tables, must be serializable too for
''' that to succeed.
''' </summary>
<Serializable()> _
Public Class CSection : Inherits CShapeBase
    Private m_strModuleName As String = "CSection"
    Private _objTables As New CTableCollection
    Public Property Tables() As CTableCollection
        Get
            Return _objTables
        End Get
        Set(ByVal value As CTableCollection)
            _objTables = value
        End Set
    End Property
    ''' <summary>
    ''' Leaves position and size at whatever values the base class starts with.
    ''' </summary>
    Public Sub New()

    End Sub
    Public Sub New(ByVal intTop As Integer, ByVal intLeft As Integer, ByVal intHeight As Integer, _
        ByVal intWidth As Integer)
        ' If one of the inherited setters throws, the error is reported and the assignments after
        ' it are skipped, so the section keeps partial values.
        Try
            Top = intTop
            Left = intLeft
            Height = intHeight
            Width = intWidth
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
End Class
''' <summary>
''' Index is set when a section is added and is not renumbered by removals, so keyed calls use
''' the section's current position in the list.
''' </summary>
Public Class CSectionCollection : Inherits CollectionBase
    Private m_strModuleName As String = "CSectionCollection"
    Public Sub Add(ByVal Section As CSection)
        Try
            List.Add(Section)
            ' Index is Count - 1 after the add, for example 4 for the fifth section added.
            Section.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Add(ByVal Section As CSection, ByVal strKey As String)
        Try
            List.Add(Section)
            Section.Key = strKey
            Section.Index = Count - 1
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    Public Sub Remove(ByVal index As Integer)
        Try
            ' Invalid positions are reported with a message box rather than an exception.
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
                ' Nothing or an empty key skips the search, and only the first matching section is
                ' removed.
                For Each objObject As Object In Me
                    Dim Section As CSection = objObject
                    If Section.Key = strKey Then
                        intIndex = List.IndexOf(Section)
                        If (intIndex > (Count - 1) Or intIndex < 0) Then
                            MessageBox.Show("Index not valid!")
                        Else
                            List.RemoveAt(intIndex)
                        End If
                        ' The loop must end here, because the list has changed and the enumerator
                        ' would throw on its next step.
                        Exit For
                    End If
                Next
            End If
        Catch exc As Exception
            MExceptionHandler.HandleException(m_strModuleName, exc)
        End Try
    End Sub
    ' Indexer for CSectionCollection collection.
    Default Public ReadOnly Property Item(ByVal index As Integer) As CSection
        Get
            Try
                ' A bad position is reported and the getter returns Nothing.
                Return CType(List.Item(index), CSection)
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
    Default Public ReadOnly Property Item(ByVal strKey As String) As CSection
        Get
            Try
                ' Returns the first section with the key, or Nothing if no section has it.
                If strKey <> vbNullString Then
                    For Each objObject As Object In Me
                        Dim Section As CSection = objObject
                        If Section.Key = strKey Then
                            Return Section
                        End If
                    Next
                End If
            Catch exc As Exception
                MExceptionHandler.HandleException(m_strModuleName, exc)
            End Try
        End Get
    End Property
End Class
