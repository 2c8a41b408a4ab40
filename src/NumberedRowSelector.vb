' Paints a number in each Xceed grid data row's selector in place of the default foreground.
' IndexType picks the number: the row's data source position plus one, or its position among the
' parent group's sorted data rows. The grid builds one selector per row from a template through
' CreateInstance, and the protected constructor copies IndexType across. Rows that are not data
' rows keep the base painting.
Option Explicit On 

Imports Xceed.Grid
Imports Xceed.Grid.Collections

Public Class NumberedRowSelector
    Inherits RowSelector

    Private m_strModuleName As String = "NumberedRowSelector"
    Private m_indexType As IndexTypeEnum = IndexTypeEnum.DataSourceIndex

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal IndexType As IndexTypeEnum)
        MyBase.New()
        m_indexType = IndexType
    End Sub

    ''' <summary>
    ''' The copy constructor is what carries a designer-set IndexType from the template onto each
    ''' per-row instance.
    ''' </summary>
    Protected Sub New(ByVal template As NumberedRowSelector, ByVal parentRow As Row)
        MyBase.New(template, parentRow)
        m_indexType = template.m_indexType
    End Sub

    Protected Overrides Function CreateInstance(ByVal parentRow As Row) As RowSelector
        Return New NumberedRowSelector(Me, parentRow)
    End Function 'CreateInstance 

    <Xceed.Grid.ApplyToDesigner(True)> _
    Public Property IndexType() As IndexTypeEnum
        Get
            Return m_indexType
        End Get
        Set(ByVal Value As IndexTypeEnum)
            m_indexType = Value
        End Set
    End Property

    Protected Overrides Sub PaintForeground(ByVal e As Xceed.Grid.GridPaintEventArgs)

        Try

            If TypeOf Me.Row Is Xceed.Grid.DataRow Then

                Dim dr As Xceed.Grid.DataRow = CType(Me.Row, Xceed.Grid.DataRow)
                Dim index As Integer = 0

                Select Case IndexType
                    Case IndexTypeEnum.DataSourceIndex
                        ' This number is one-based: a data row with Index 0 is painted as "1".
                        index = dr.Index + 1
                    Case IndexTypeEnum.GroupIndex
                        ' IndexOf gives a zero-based position, so the first row in its group is
                        ' painted as "0".
                        index = dr.ParentGroup.GetSortedDataRows(False).IndexOf(dr)
                End Select

                Dim sbBrush As New SolidBrush(GetForeColorToPaint())
                e.Graphics.DrawString(index.ToString, Font, sbBrush, ClientRectangle)
                ' The brush is created and disposed on every paint call because it wraps a GDI
                ' resource.
                sbBrush.Dispose()

            Else
                MyBase.PaintForeground(e)
            End If

        Catch ex As Exception
            ' Painting errors are sent to the shared handler under this module's name instead of
            ' being raised out of the paint call.
            MExceptionHandler.HandleException(m_strModuleName, ex)
        End Try

    End Sub

End Class
