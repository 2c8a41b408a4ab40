' Stand-in for the Xceed.Grid grid library (namespaces Xceed.Grid, Xceed.Grid.Editors,
' Xceed.Grid.Collections and Xceed.Utils): only the types and members the program calls, written
' from how its editors use them. GridControl is a UserControl that hosts an unbound DataGridView.
' Data rows come first and the insertion row, when FooterRows holds one, is always the last grid row.
' A bound DataView is copied in once and every later change (cell value, new row, removal) is
' written through to it.
Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace Global.Xceed.Utils
    ' Imported by FSentenceEditor.vb; nothing in it is used. One type avoids warning BC40056.
    Public Class NamespaceMarker
    End Class
End Namespace

Namespace Global.Xceed.Grid

    ''' <summary>
    ''' Keeps the key the program sets. Nothing is checked.
    ''' </summary>
    Public NotInheritable Class Licenser
        Public Shared Property LicenseKey As String
    End Class

    ''' <summary>
    ''' Any value but None lets data rows grow to fit their (wrapped) text.
    ''' </summary>
    Public Enum AutoHeightMode
        None
        Minimum
        DisplayLines
        AllContent
        Always
    End Enum

    ''' <summary>
    ''' Same order as System.Windows.Forms.ScrollBars, so the values convert directly.
    ''' </summary>
    Public Enum GridScrollBars
        None
        Horizontal
        Vertical
        Both
    End Enum

    Public Enum HorizontalAlignment
        Left
        Center
        Right
    End Enum

    Public Enum SortDirection
        None
        Ascending
        Descending
    End Enum

    Public Class GridPaintEventArgs : Inherits EventArgs
        Friend Sub New(ByVal g As Graphics)
            Graphics = g
        End Sub
        Public ReadOnly Property Graphics As Graphics
    End Class

    Public Class EnteringEditEventArgs : Inherits EventArgs
    End Class
    Public Class LeavingEditEventArgs : Inherits EventArgs
    End Class
    Public Class ValueChangingEventArgs : Inherits EventArgs
    End Class

    <AttributeUsage(AttributeTargets.All)> Public Class ApplyToDesignerAttribute : Inherits Attribute
        Public Sub New(ByVal apply As Boolean)
        End Sub
    End Class

    ''' <summary>
    ''' A grid column. It owns its DataGridView column from the start, so settings made before the
    ''' column is added to a grid are kept. FieldName is the DataColumn it maps to when bound.
    ''' </summary>
    Public Class Column
        Friend ReadOnly GridColumn As DataGridViewColumn
        Friend ReadOnly FieldName As String

        Public Sub New()
            Me.New(String.Empty, Nothing)
        End Sub
        Public Sub New(ByVal fieldName As String)
            Me.New(fieldName, Nothing)
        End Sub
        Public Sub New(ByVal fieldName As String, ByVal dataType As Type)
            Me.FieldName = fieldName
            GridColumn = New DataGridViewColumn(New GridControl.GridTextCell)
            GridColumn.HeaderText = fieldName
            GridColumn.SortMode = DataGridViewColumnSortMode.NotSortable
            GridColumn.ValueType = dataType
        End Sub

        Public Property Title As String
            Get
                Return GridColumn.HeaderText
            End Get
            Set(ByVal value As String)
                GridColumn.HeaderText = value
            End Set
        End Property

        ''' <summary>
        ''' Widths below the column minimum (callers compute them from the grid width) are raised
        ''' to it instead of throwing.
        ''' </summary>
        Public Property Width As Integer
            Get
                Return GridColumn.Width
            End Get
            Set(ByVal value As Integer)
                GridColumn.Width = Math.Max(value, GridColumn.MinimumWidth)
            End Set
        End Property

        Public Property Font As Font
            Get
                Return GridColumn.DefaultCellStyle.Font
            End Get
            Set(ByVal value As Font)
                GridColumn.DefaultCellStyle.Font = value
            End Set
        End Property

        ' Columns are never reordered, grouped or sorted; these only keep what the designer sets.
        Public Property VisibleIndex As Integer
        Public Property CanBeGrouped As Boolean
        Public Property CanBeSorted As Boolean
        Public Property SortDirection As SortDirection

        ''' <summary>
        ''' Position in the grid's Columns, or -1 before the column is added.
        ''' </summary>
        Public ReadOnly Property Index As Integer
            Get
                Return GridColumn.Index
            End Get
        End Property
    End Class

    ''' <summary>
    ''' GridControl.Columns. Adding puts the column into the DataGridView; clearing removes every
    ''' column and, as the DataGridView does, every row.
    ''' </summary>
    Public Class ColumnList
        Inherits CollectionBase
        Private ReadOnly m_grid As GridControl

        Friend Sub New(ByVal grid As GridControl)
            m_grid = grid
        End Sub

        Public Sub Add(ByVal c As Column)
            List.Add(c)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
                Return CType(List(index), Column)
            End Get
        End Property

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            m_grid.View.Columns.Insert(index, CType(value, Column).GridColumn)
            m_grid.SyncRows()
        End Sub

        Protected Overrides Sub OnClear()
            m_grid.ClearRows(True)
        End Sub
    End Class

    ''' <summary>
    ''' One cell of a row. While its row is in a grid, Value is the DataGridView cell's value;
    ''' a cell that is not in a grid (the designer's template cells) keeps its own value.
    ''' </summary>
    Public Class Cell
        Public Event EnteringEdit(ByVal sender As Object, ByVal e As EnteringEditEventArgs)
        Public Event LeavingEdit(ByVal sender As Object, ByVal e As LeavingEditEventArgs)
        Public Event ValueChanging(ByVal sender As Object, ByVal e As ValueChangingEventArgs)

        Private ReadOnly m_row As CellRow
        Private ReadOnly m_index As Integer
        Private m_value As Object

        Public Sub New()
        End Sub

        Friend Sub New(ByVal row As CellRow, ByVal index As Integer)
            m_row = row
            m_index = index
        End Sub

        Friend ReadOnly Property GridCell As DataGridViewCell
            Get
                If m_row Is Nothing OrElse m_row.GridRow Is Nothing Then Return Nothing
                Return m_row.GridRow.Cells(m_index)
            End Get
        End Property

        Public Property Value As Object
            Get
                Dim gc As DataGridViewCell = GridCell
                If gc Is Nothing Then Return m_value
                Return gc.Value
            End Get
            Set(ByVal value As Object)
                Dim gc As DataGridViewCell = GridCell
                If gc Is Nothing Then
                    m_value = value
                Else
                    gc.Value = value
                End If
            End Set
        End Property

        Public Property BackColor As Color

        Public ReadOnly Property IsBeingEdited As Boolean
            Get
                Dim gc As DataGridViewCell = GridCell
                Return gc IsNot Nothing AndAlso gc.IsInEditMode
            End Get
        End Property

        ''' <summary>
        ''' The in-place GridTextBox while this cell is being edited, otherwise Nothing.
        ''' </summary>
        Public ReadOnly Property CurrentEditor As Control
            Get
                If Not IsBeingEdited Then Return Nothing
                Return GridCell.DataGridView.EditingControl
            End Get
        End Property

        Public ReadOnly Property CellEditor As Control
            Get
                Return CurrentEditor
            End Get
        End Property

        Friend Sub RaiseEnteringEdit()
            RaiseEvent EnteringEdit(Me, New EnteringEditEventArgs)
        End Sub
        Friend Sub RaiseLeavingEdit()
            RaiseEvent LeavingEdit(Me, New LeavingEditEventArgs)
        End Sub
        Friend Sub RaiseValueChanging()
            RaiseEvent ValueChanging(Me, New ValueChangingEventArgs)
        End Sub
    End Class

    Public Class DataCell : Inherits Cell
    End Class
    Public Class InsertionCell : Inherits Cell
    End Class
    Public Class ColumnManagerCell : Inherits Cell
    End Class

    ''' <summary>
    ''' CellRow.Cells. The same Cell objects are handed out each time, so a WithEvents field keeps
    ''' receiving the events of the cell it holds.
    ''' </summary>
    Public Class CellList
        Inherits CollectionBase

        Default Public ReadOnly Property Item(ByVal index As Integer) As Cell
            Get
                Return CType(InnerList(index), Cell)
            End Get
        End Property

        Friend Sub Sync(ByVal row As CellRow, ByVal count As Integer)
            While InnerList.Count < count
                InnerList.Add(New Cell(row, InnerList.Count))
            End While
            While InnerList.Count > count
                InnerList.RemoveAt(InnerList.Count - 1)
            End While
        End Sub
    End Class

    ''' <summary>
    ''' Base of every row. Grid and GridRow are set while the row is shown by a grid.
    ''' </summary>
    Public Class Row
        Implements System.ComponentModel.ISupportInitialize

        Friend Grid As GridControl
        Friend GridRow As DataGridViewRow
        Private m_backColor As Color
        Private m_selector As RowSelector

        Public Property BackColor As Color
            Get
                Return m_backColor
            End Get
            Set(ByVal value As Color)
                m_backColor = value
                ApplyStyle()
            End Set
        End Property

        Public ReadOnly Property IsSelected As Boolean
            Get
                Return GridRow IsNot Nothing AndAlso GridRow.Selected
            End Get
        End Property

        Public ReadOnly Property IsCurrent As Boolean
            Get
                Return Grid IsNot Nothing AndAlso Grid.CurrentRow Is Me
            End Get
        End Property

        ''' <summary>
        ''' Takes a data row out of its grid and out of the bound data source.
        ''' </summary>
        Public Sub Remove()
            If Grid IsNot Nothing Then Grid.RemoveRow(Me)
        End Sub

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' The selector painted in the row header; a default one unless a template gave another.
        ''' </summary>
        Friend Property Selector As RowSelector
            Get
                If m_selector Is Nothing Then m_selector = New RowSelector().CreateFor(Me)
                Return m_selector
            End Get
            Set(ByVal value As RowSelector)
                m_selector = value
            End Set
        End Property

        Friend Sub Attach(ByVal owner As GridControl, ByVal gr As DataGridViewRow)
            Grid = owner
            GridRow = gr
            gr.Tag = Me
            ApplyStyle()
        End Sub

        Friend Overridable Sub ApplyStyle()
            If GridRow IsNot Nothing Then GridRow.DefaultCellStyle.BackColor = m_backColor
        End Sub
    End Class

    Public Class CellRow : Inherits Row
        Private ReadOnly m_cells As New CellList

        Public ReadOnly Property Cells As CellList
            Get
                If GridRow IsNot Nothing Then m_cells.Sync(Me, GridRow.Cells.Count)
                Return m_cells
            End Get
        End Property

        ''' <summary>
        ''' Commits the text being typed in the row. On an insertion row the typed row is also
        ''' appended to DataRows.
        ''' </summary>
        Public Sub EndEdit()
            If Grid IsNot Nothing Then Grid.EndRowEdit(Me)
        End Sub

        Public Overridable ReadOnly Property IsBeingEdited As Boolean
            Get
                Return Grid IsNot Nothing AndAlso GridRow IsNot Nothing AndAlso
                    Grid.View.IsCurrentCellInEditMode AndAlso Grid.View.CurrentRow Is GridRow
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Grouping is never turned on, so the grid's data rows form its only group.
    ''' </summary>
    Public Class Group
        Private ReadOnly m_rows As DataRowList
        Friend Sub New(ByVal rows As DataRowList)
            m_rows = rows
        End Sub
        Public Function GetSortedDataRows(ByVal recursive As Boolean) As DataRowList
            Return m_rows
        End Function
    End Class

    ''' <summary>
    ''' A data row, or a template that the data rows of a grid copy (DataRowTemplate).
    ''' Source is the bound System.Data.DataRow it writes through to.
    ''' </summary>
    Public Class DataRow : Inherits CellRow
        Friend Source As System.Data.DataRow

        Public Sub New()
        End Sub

        Public Sub New(ByVal rowSelector As RowSelector)
            Selector = rowSelector
        End Sub

        Friend Sub New(ByVal template As DataRow)
            AutoHeightMode = template.AutoHeightMode
            WordWrap = template.WordWrap
            Font = template.Font
            BackColor = template.BackColor
            ClipPartialLine = template.ClipPartialLine
            FitHeightToEditors = template.FitHeightToEditors
            Selector = template.Selector.CreateFor(Me)
        End Sub

        Public Property AutoHeightMode As AutoHeightMode
        Public Property WordWrap As Boolean
        Public Property Font As Font
        Public Property ClipPartialLine As Boolean
        Public Property FitHeightToEditors As Boolean

        ''' <summary>
        ''' Position in DataRows; data rows come first in the DataGridView, so it is the grid index.
        ''' </summary>
        Public ReadOnly Property Index As Integer
            Get
                If GridRow Is Nothing Then Return -1
                Return GridRow.Index
            End Get
        End Property

        Public ReadOnly Property ParentGroup As Group
            Get
                If Grid Is Nothing Then Return Nothing
                Return Grid.RootGroup
            End Get
        End Property

        Friend Overrides Sub ApplyStyle()
            MyBase.ApplyStyle()
            If GridRow Is Nothing Then Return
            GridRow.DefaultCellStyle.Font = Font
            GridRow.DefaultCellStyle.WrapMode = If(WordWrap, DataGridViewTriState.True, DataGridViewTriState.NotSet)
        End Sub
    End Class

    ''' <summary>
    ''' The "new row" kept below the data rows. Typing in it raises EditBegun; Enter or EndEdit
    ''' appends its values as the last data row, empties it and raises EditEnded.
    ''' </summary>
    Public Class InsertionRow : Inherits CellRow
        Public Event EditBegun As EventHandler
        Public Event EditEnded As EventHandler

        Private m_begun As Boolean

        ''' <summary>
        ''' True from the first keystroke (or value set by code after it) until the row is
        ''' committed.
        ''' </summary>
        Public Overrides ReadOnly Property IsBeingEdited As Boolean
            Get
                Return m_begun
            End Get
        End Property

        Friend Sub BeginInput()
            If m_begun Then Return
            m_begun = True
            RaiseEvent EditBegun(Me, EventArgs.Empty)
        End Sub

        Friend Sub EndInput()
            m_begun = False
            RaiseEvent EditEnded(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' The row keeps its colour when selected.
        ''' </summary>
        Friend Overrides Sub ApplyStyle()
            MyBase.ApplyStyle()
            If GridRow Is Nothing OrElse BackColor.IsEmpty Then Return
            GridRow.DefaultCellStyle.SelectionBackColor = BackColor
            GridRow.DefaultCellStyle.SelectionForeColor = SystemColors.WindowText
        End Sub
    End Class

    ''' <summary>
    ''' In FixedHeaderRows it makes the grid show the column titles.
    ''' </summary>
    Public Class ColumnManagerRow : Inherits CellRow
    End Class

    ''' <summary>
    ''' GridControl.DataRows, in grid order. The grid keeps it in step with its DataGridView.
    ''' </summary>
    Public Class DataRowList
        Inherits CollectionBase
        Private ReadOnly m_grid As GridControl

        Friend Sub New(ByVal grid As GridControl)
            m_grid = grid
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As DataRow
            Get
                Return CType(InnerList(index), DataRow)
            End Get
        End Property

        ''' <summary>
        ''' Appends an empty data row (to the bound source too) and returns it.
        ''' </summary>
        Public Function AddNew() As DataRow
            Return m_grid.AddDataRow(Nothing, Nothing)
        End Function

        Public Function IndexOf(ByVal row As DataRow) As Integer
            Return InnerList.IndexOf(row)
        End Function

        Friend Sub InnerAdd(ByVal row As DataRow)
            InnerList.Add(row)
        End Sub

        Friend Sub InnerRemove(ByVal row As DataRow)
            InnerList.Remove(row)
        End Sub

        Friend Sub InnerClear()
            InnerList.Clear()
        End Sub

        Protected Overrides Sub OnClear()
            m_grid.ClearRows(False)
        End Sub
    End Class

    ''' <summary>
    ''' FixedHeaderRows, FooterRows, and the snapshot SelectedRows returns (no grid).
    ''' </summary>
    Public Class RowList
        Inherits CollectionBase
        Private ReadOnly m_grid As GridControl

        Friend Sub New(ByVal grid As GridControl)
            m_grid = grid
        End Sub

        Public Sub Add(ByVal r As Row)
            List.Add(r)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
                Return CType(List(index), Row)
            End Get
        End Property

        Friend Sub InnerAdd(ByVal r As Row)
            InnerList.Add(r)
        End Sub

        Protected Overrides Sub OnInsertComplete(ByVal index As Integer, ByVal value As Object)
            If m_grid IsNot Nothing Then m_grid.SyncRows()
        End Sub

        Protected Overrides Sub OnClear()
            If m_grid Is Nothing Then Return
            For Each r As Row In InnerList
                m_grid.DropRow(r)
            Next
        End Sub

        Protected Overrides Sub OnClearComplete()
            If m_grid IsNot Nothing Then m_grid.SyncRows()
        End Sub
    End Class

    ''' <summary>
    ''' Paints the row header of one row. Each row gets its own instance, made by CreateInstance
    ''' from the template row's selector.
    ''' </summary>
    Public Class RowSelector
        Private m_font As Font
        Private m_bounds As Rectangle

        Public Sub New()
        End Sub

        Protected Sub New(ByVal template As RowSelector, ByVal parentRow As Row)
            Row = parentRow
            If template Is Nothing Then Return
            m_font = template.m_font
            HorizontalAlignment = template.HorizontalAlignment
        End Sub

        Protected Overridable Function CreateInstance(ByVal parentRow As Row) As RowSelector
            Return New RowSelector(Me, parentRow)
        End Function

        ''' <summary>
        ''' The default header: a small arrow on the current row, a star on the insertion row.
        ''' </summary>
        Protected Overridable Sub PaintForeground(ByVal e As GridPaintEventArgs)
            Dim b As Rectangle = ClientRectangle
            Using br As New SolidBrush(GetForeColorToPaint())
                If Row IsNot Nothing AndAlso Row.IsCurrent Then
                    Dim x As Integer = b.Left + b.Width \ 2 - 2
                    Dim y As Integer = b.Top + b.Height \ 2
                    e.Graphics.FillPolygon(br, New Point() {New Point(x, y - 4), New Point(x + 4, y), New Point(x, y + 4)})
                ElseIf TypeOf Row Is InsertionRow Then
                    Using sf As New StringFormat With {.Alignment = StringAlignment.Center, .LineAlignment = StringAlignment.Center}
                        e.Graphics.DrawString("*", Font, br, b, sf)
                    End Using
                End If
            End Using
        End Sub

        Public Property HorizontalAlignment As HorizontalAlignment

        Public ReadOnly Property Row As Row

        Public Property Font As Font
            Get
                If m_font Is Nothing Then Return Control.DefaultFont
                Return m_font
            End Get
            Set(ByVal value As Font)
                m_font = value
            End Set
        End Property

        ''' <summary>
        ''' The header cell's area during PaintForeground.
        ''' </summary>
        Public ReadOnly Property ClientRectangle As Rectangle
            Get
                Return m_bounds
            End Get
        End Property

        Protected Overridable Function GetForeColorToPaint() As Color
            Return SystemColors.ControlText
        End Function

        Friend Function CreateFor(ByVal parentRow As Row) As RowSelector
            Return CreateInstance(parentRow)
        End Function

        Friend Sub Paint(ByVal g As Graphics, ByVal bounds As Rectangle)
            m_bounds = bounds
            PaintForeground(New GridPaintEventArgs(g))
        End Sub
    End Class

    ''' <summary>
    ''' The row-header pane; its width is the DataGridView's row header width.
    ''' </summary>
    Public Class RowSelectorPane
        Private ReadOnly m_view As DataGridView
        Friend Sub New(ByVal view As DataGridView)
            m_view = view
        End Sub
        Public Property Width As Integer
            Get
                Return m_view.RowHeadersWidth
            End Get
            Set(ByVal value As Integer)
                m_view.RowHeadersWidth = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The grid: a UserControl hosting an unbound DataGridView (View). Its rows are tagged with
    ''' their Row objects. Key and resize events of the inner grid reach this control's own
    ''' KeyUp and Resize.
    ''' </summary>
    Public Class GridControl : Inherits UserControl
        Implements System.ComponentModel.ISupportInitialize

        Public Event DataRowsChanged As EventHandler
        Public Event CurrentCellChanged As EventHandler
        Public Event CurrentColumnChanged As EventHandler
        Public Event FirstVisibleRowChanged As EventHandler

        Friend WithEvents View As New GridView
        Private ReadOnly m_columns As ColumnList
        Private ReadOnly m_dataRows As DataRowList
        Private ReadOnly m_headerRows As RowList
        Private ReadOnly m_footerRows As RowList
        Private ReadOnly m_selectorPane As RowSelectorPane
        Friend ReadOnly RootGroup As Group
        Private m_template As New DataRow
        Private m_dataView As System.Data.DataView
        Private m_selectionMode As SelectionMode = SelectionMode.MultiExtended
        Private m_currentColumn As Integer = -1
        Private m_firstVisibleRow As Integer = -1

        Public Sub New()
            m_columns = New ColumnList(Me)
            m_dataRows = New DataRowList(Me)
            m_headerRows = New RowList(Me)
            m_footerRows = New RowList(Me)
            m_selectorPane = New RowSelectorPane(View)
            RootGroup = New Group(m_dataRows)
            View.Owner = Me
            View.Dock = DockStyle.Fill
            View.BorderStyle = BorderStyle.None
            View.AllowUserToAddRows = False
            View.AllowUserToDeleteRows = False
            View.AllowUserToResizeRows = False
            View.ColumnHeadersVisible = False
            View.SelectionMode = DataGridViewSelectionMode.FullRowSelect
            View.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            View.RowHeadersWidth = 20
            ' An emptied cell holds Nothing, as a never-filled one does.
            View.DefaultCellStyle.DataSourceNullValue = Nothing
            Controls.Add(View)
        End Sub

#Region " Collections and properties "

        Public ReadOnly Property Columns As ColumnList
            Get
                Return m_columns
            End Get
        End Property

        Public ReadOnly Property DataRows As DataRowList
            Get
                Return m_dataRows
            End Get
        End Property

        Public ReadOnly Property FixedHeaderRows As RowList
            Get
                Return m_headerRows
            End Get
        End Property

        Public ReadOnly Property FooterRows As RowList
            Get
                Return m_footerRows
            End Get
        End Property

        ''' <summary>
        ''' The selected data rows in grid order, read afresh on each call, so it shrinks as soon
        ''' as one of them is removed.
        ''' </summary>
        Public ReadOnly Property SelectedRows As RowList
            Get
                Dim list As New RowList(Nothing)
                For Each r As DataRow In m_dataRows
                    If r.IsSelected Then list.InnerAdd(r)
                Next
                Return list
            End Get
        End Property

        Public Property CurrentCell As Cell
            Get
                Dim gc As DataGridViewCell = View.CurrentCell
                If gc Is Nothing Then Return Nothing
                Return CType(View.Rows(gc.RowIndex).Tag, CellRow).Cells(gc.ColumnIndex)
            End Get
            Set(ByVal value As Cell)
                View.CurrentCell = If(value Is Nothing, Nothing, value.GridCell)
            End Set
        End Property

        Public ReadOnly Property CurrentColumn As Column
            Get
                If View.CurrentCell Is Nothing Then Return Nothing
                Return m_columns(View.CurrentCell.ColumnIndex)
            End Get
        End Property

        Public ReadOnly Property CurrentRow As Row
            Get
                If View.CurrentRow Is Nothing Then Return Nothing
                Return CType(View.CurrentRow.Tag, Row)
            End Get
        End Property

        ''' <summary>
        ''' Data rows created afterwards copy its settings and clone its row selector.
        ''' </summary>
        Public Property DataRowTemplate As DataRow
            Get
                Return m_template
            End Get
            Set(ByVal value As DataRow)
                m_template = value
            End Set
        End Property

        ''' <summary>
        ''' A DataView. Setting it rebuilds the grid with one column per DataColumn and one data
        ''' row per view row; later changes are written back to the table.
        ''' </summary>
        Public Property DataSource As Object
            Get
                Return m_dataView
            End Get
            Set(ByVal value As Object)
                m_dataView = Nothing
                m_columns.Clear()
                Dim source As System.Data.DataView = CType(value, System.Data.DataView)
                If source Is Nothing Then Return
                For Each dc As System.Data.DataColumn In source.Table.Columns
                    m_columns.Add(New Column(dc.ColumnName, dc.DataType))
                Next
                For Each drv As System.Data.DataRowView In source
                    AddDataRow(drv.Row.ItemArray, drv.Row)
                Next
                m_dataView = source
                RaiseRowsChanged(False)
            End Set
        End Property

        Public ReadOnly Property RowSelectorPane As RowSelectorPane
            Get
                Return m_selectorPane
            End Get
        End Property

        Public Property ScrollBars As GridScrollBars
            Get
                Return CType(View.ScrollBars, GridScrollBars)
            End Get
            Set(ByVal value As GridScrollBars)
                View.ScrollBars = CType(value, ScrollBars)
            End Set
        End Property

        Public Property SelectionMode As SelectionMode
            Get
                Return m_selectionMode
            End Get
            Set(ByVal value As SelectionMode)
                m_selectionMode = value
                View.MultiSelect = value = SelectionMode.MultiSimple OrElse value = SelectionMode.MultiExtended
            End Set
        End Property

        Public Property SelectionBackColor As Color
            Get
                Return View.DefaultCellStyle.SelectionBackColor
            End Get
            Set(ByVal value As Color)
                View.DefaultCellStyle.SelectionBackColor = value
            End Set
        End Property

        Public Property SelectionForeColor As Color
            Get
                Return View.DefaultCellStyle.SelectionForeColor
            End Get
            Set(ByVal value As Color)
                View.DefaultCellStyle.SelectionForeColor = value
            End Set
        End Property

        ' Cell text is wrapped or clipped by the DataGridView; the setting is only kept.
        Public Property Trimming As StringTrimming

#End Region

#Region " Public methods "

        ''' <summary>
        ''' Bulk loads are bracketed by these; layout waits until EndInit.
        ''' </summary>
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
            View.SuspendLayout()
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
            View.ResumeLayout()
        End Sub

        ''' <summary>
        ''' Unbinds and removes every row, column, header row and footer row.
        ''' </summary>
        Public Sub Clear()
            m_dataView = Nothing
            m_columns.Clear()
            m_headerRows.Clear()
            m_footerRows.Clear()
        End Sub

        Public Sub Print()
            Using doc As PrintDocument = CreatePrintDocument()
                doc.Print()
            End Using
        End Sub

        Public Sub PrintPreview()
            Using doc As PrintDocument = CreatePrintDocument(), dlg As New PrintPreviewDialog
                dlg.Document = doc
                dlg.ShowDialog()
            End Using
        End Sub

#End Region

#Region " Rows "

        ''' <summary>
        ''' Appends a data row before the insertion row. With source, the row shows an existing
        ''' bound row (binding). Without it, a bound grid first adds an empty row to the view, so
        ''' the values written next reach the table.
        ''' </summary>
        Friend Function AddDataRow(ByVal values As Object(), ByVal source As System.Data.DataRow) As DataRow
            Dim row As New DataRow(m_template)
            InsertGridRow(row, m_dataRows.Count)
            m_dataRows.InnerAdd(row)
            If source Is Nothing AndAlso m_dataView IsNot Nothing Then
                Dim drv As System.Data.DataRowView = m_dataView.AddNew()
                drv.EndEdit()
                row.Source = drv.Row
            End If
            If values IsNot Nothing Then
                For i As Integer = 0 To Math.Min(values.Length, m_columns.Count) - 1
                    row.GridRow.Cells(i).Value = values(i)
                Next
            End If
            If source IsNot Nothing Then
                row.Source = source
            Else
                RaiseRowsChanged(m_dataRows.Count > 1)
            End If
            Return row
        End Function

        Private Sub InsertGridRow(ByVal row As Row, ByVal index As Integer)
            Dim gr As New DataGridViewRow
            gr.CreateCells(View)
            row.Attach(Me, gr)
            View.Rows.Insert(index, gr)
        End Sub

        Friend Sub RemoveRow(ByVal row As Row)
            Dim dr As DataRow = TryCast(row, DataRow)
            If dr Is Nothing OrElse dr.GridRow Is Nothing Then Return
            If dr.Source IsNot Nothing Then dr.Source.Delete()
            ' Removing the current row would select the row that becomes current; the other rows
            ' keep the selection they had instead.
            Dim keep As RowList = SelectedRows
            View.Rows.Remove(dr.GridRow)
            m_dataRows.InnerRemove(dr)
            dr.GridRow = Nothing
            dr.Grid = Nothing
            View.ClearSelection()
            For Each r As Row In keep
                If r IsNot dr Then r.GridRow.Selected = True
            Next
            RaiseRowsChanged(True)
        End Sub

        ''' <summary>
        ''' Takes a header or footer row out of the grid when its list is cleared.
        ''' </summary>
        Friend Sub DropRow(ByVal row As Row)
            If row.GridRow IsNot Nothing Then View.Rows.Remove(row.GridRow)
            row.GridRow = Nothing
            row.Grid = Nothing
        End Sub

        ''' <summary>
        ''' Empties the DataGridView (and its columns when asked). Footer rows stay in FooterRows
        ''' and come back through SyncRows once columns exist.
        ''' </summary>
        Friend Sub ClearRows(ByVal withColumns As Boolean)
            Dim hadRows As Boolean = m_dataRows.Count > 0
            For Each gr As DataGridViewRow In View.Rows
                CType(gr.Tag, Row).GridRow = Nothing
            Next
            View.Rows.Clear()
            If withColumns Then View.Columns.Clear()
            m_dataRows.InnerClear()
            SyncRows()
            If hadRows Then RaiseEvent DataRowsChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>
        ''' Shows the column titles when a ColumnManagerRow is in FixedHeaderRows and gives each
        ''' insertion row in FooterRows its place at the end, once there are columns.
        ''' </summary>
        Friend Sub SyncRows()
            View.ColumnHeadersVisible = False
            For Each r As Row In m_headerRows
                If TypeOf r Is ColumnManagerRow Then View.ColumnHeadersVisible = True
            Next
            If View.Columns.Count = 0 Then Return
            For Each r As Row In m_footerRows
                If TypeOf r Is InsertionRow AndAlso r.GridRow Is Nothing Then InsertGridRow(r, View.Rows.Count)
            Next
        End Sub

        ''' <summary>
        ''' Commits the cell being edited in the row. An insertion row holding typed values then
        ''' becomes the last data row and is emptied.
        ''' </summary>
        Friend Sub EndRowEdit(ByVal row As CellRow)
            If row.GridRow Is Nothing Then Return
            If View.IsCurrentCellInEditMode AndAlso View.CurrentRow Is row.GridRow Then View.EndEdit()
            Dim ins As InsertionRow = TryCast(row, InsertionRow)
            If ins Is Nothing OrElse Not ins.IsBeingEdited Then Return
            Dim values(row.GridRow.Cells.Count - 1) As Object
            For i As Integer = 0 To values.Length - 1
                values(i) = row.GridRow.Cells(i).Value
                row.GridRow.Cells(i).Value = Nothing
            Next
            AddDataRow(values, Nothing)
            ins.EndInput()
        End Sub

        ''' <summary>
        ''' Enter on the insertion row commits it and leaves the first cell current for the next
        ''' entry. Returns False on other rows so the key keeps its usual meaning.
        ''' </summary>
        Friend Function CommitOnEnter() As Boolean
            Dim ins As InsertionRow = TryCast(CurrentRow, InsertionRow)
            If ins Is Nothing Then Return False
            ins.EndEdit()
            If ins.GridRow IsNot Nothing Then View.CurrentCell = ins.GridRow.Cells(0)
            Return True
        End Function

        Private Sub RaiseRowsChanged(ByVal hadRows As Boolean)
            RaiseEvent DataRowsChanged(Me, EventArgs.Empty)
            If Not hadRows AndAlso m_dataRows.Count > 0 Then RaiseEvent FirstVisibleRowChanged(Me, EventArgs.Empty)
        End Sub

#End Region

#Region " Inner grid events "

        Private Sub View_CellPainting(ByVal sender As Object, ByVal e As DataGridViewCellPaintingEventArgs) Handles View.CellPainting
            If e.ColumnIndex <> -1 OrElse e.RowIndex < 0 Then Return
            e.Paint(e.ClipBounds, DataGridViewPaintParts.Background Or DataGridViewPaintParts.Border)
            Dim row As Row = CType(View.Rows(e.RowIndex).Tag, Row)
            If row IsNot Nothing Then
                Dim b As Rectangle = e.CellBounds
                b.Inflate(-2, -1)
                row.Selector.Paint(e.Graphics, b)
            End If
            e.Handled = True
        End Sub

        ''' <summary>
        ''' Fits the row's height to its new text and writes the value of a bound row to its
        ''' DataRow (Nothing as DBNull).
        ''' </summary>
        Private Sub View_CellValueChanged(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles View.CellValueChanged
            If e.RowIndex < 0 OrElse e.ColumnIndex < 0 Then Return
            Dim row As DataRow = TryCast(View.Rows(e.RowIndex).Tag, DataRow)
            If row Is Nothing Then Return
            FitRow(row)
            If row.Source Is Nothing Then Return
            Dim value As Object = View.Rows(e.RowIndex).Cells(e.ColumnIndex).Value
            row.Source(m_columns(e.ColumnIndex).FieldName) = If(value, DBNull.Value)
        End Sub

        Private Sub View_ColumnWidthChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles View.ColumnWidthChanged
            For Each row As DataRow In m_dataRows
                FitRow(row)
            Next
        End Sub

        ''' <summary>
        ''' A word-wrapped row with an AutoHeightMode grows or shrinks to its wrapped text.
        ''' </summary>
        Private Sub FitRow(ByVal row As DataRow)
            If row.WordWrap AndAlso row.AutoHeightMode <> AutoHeightMode.None AndAlso row.GridRow IsNot Nothing Then
                View.AutoResizeRow(row.GridRow.Index, DataGridViewAutoSizeRowMode.AllCellsExceptHeader)
            End If
        End Sub

        Private Sub View_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles View.CurrentCellChanged
            RaiseEvent CurrentCellChanged(Me, EventArgs.Empty)
            If View.CurrentCell Is Nothing OrElse View.CurrentCell.ColumnIndex = m_currentColumn Then Return
            m_currentColumn = View.CurrentCell.ColumnIndex
            RaiseEvent CurrentColumnChanged(Me, EventArgs.Empty)
        End Sub

        Private Sub View_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles View.CellBeginEdit
            CurrentCell.RaiseEnteringEdit()
        End Sub

        Private Sub View_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles View.CellEndEdit
            CType(View.Rows(e.RowIndex).Tag, CellRow).Cells(e.ColumnIndex).RaiseLeavingEdit()
        End Sub

        ''' <summary>
        ''' Called by the GridTextBox on the first change of an edit: the cell's value is
        ''' changing, and on the insertion row the new row's edit begins.
        ''' </summary>
        Friend Sub EditorTextChanged()
            CurrentCell.RaiseValueChanging()
            Dim ins As InsertionRow = TryCast(CurrentRow, InsertionRow)
            If ins IsNot Nothing Then ins.BeginInput()
        End Sub

        ''' <summary>
        ''' Keys reach the grid's KeyUp unless they were typed into a cell editor.
        ''' </summary>
        Private Sub View_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles View.KeyUp
            If Not View.IsCurrentCellInEditMode Then OnKeyUp(e)
        End Sub

        Private Sub View_Scroll(ByVal sender As Object, ByVal e As ScrollEventArgs) Handles View.Scroll
            If View.FirstDisplayedScrollingRowIndex = m_firstVisibleRow Then Return
            m_firstVisibleRow = View.FirstDisplayedScrollingRowIndex
            RaiseEvent FirstVisibleRowChanged(Me, EventArgs.Empty)
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            View.Focus()
        End Sub

        Protected Overrides Sub OnBackColorChanged(ByVal e As EventArgs)
            MyBase.OnBackColorChanged(e)
            View.BackgroundColor = BackColor
        End Sub

#End Region

#Region " Printing "

        ''' <summary>
        ''' Prints the column titles and then the data rows as a table across the page width,
        ''' wrapping cell text and starting new pages as needed.
        ''' </summary>
        Private Function CreatePrintDocument() As PrintDocument
            Dim doc As New PrintDocument
            Dim nextRow As Integer = 0
            AddHandler doc.BeginPrint, Sub(s, e) nextRow = 0
            AddHandler doc.PrintPage, Sub(s, e) nextRow = PrintPage(e, nextRow)
            Return doc
        End Function

        Private Function PrintPage(ByVal e As PrintPageEventArgs, ByVal firstRow As Integer) As Integer
            ' Mono's printer graphics place text in points but lines in hundredths of an inch, so
            ' there the page is drawn as a picture at three times the size, as the program prints
            ' its worksheets, and the picture is printed.
            Dim g As Graphics = e.Graphics
            Dim sheet As Bitmap = Nothing
            If Type.GetType("Mono.Runtime") IsNot Nothing Then
                sheet = New Bitmap(e.PageBounds.Width * 3, e.PageBounds.Height * 3)
                g = Graphics.FromImage(sheet)
                g.Clear(Color.White)
                g.ScaleTransform(3, 3)
            End If
            Dim totalWidth As Integer = 0
            For Each c As Column In m_columns
                totalWidth += c.Width
            Next
            Dim bounds As Rectangle = e.MarginBounds
            Dim scale As Single = CSng(bounds.Width / Math.Max(totalWidth, 1))
            Dim titles(m_columns.Count - 1) As String
            For i As Integer = 0 To titles.Length - 1
                titles(i) = m_columns(i).Title
            Next
            Dim y As Single = bounds.Top
            Using bold As New Font(Font, FontStyle.Bold)
                y += PrintLine(g, titles, bold, bounds.Left, y, scale, True)
            End Using
            Dim index As Integer = firstRow
            While index < m_dataRows.Count
                Dim texts(m_columns.Count - 1) As String
                For i As Integer = 0 To texts.Length - 1
                    texts(i) = Convert.ToString(m_dataRows(index).Cells(i).Value)
                Next
                Dim height As Single = PrintLine(g, texts, Font, bounds.Left, y, scale, False)
                If y + height > bounds.Bottom AndAlso index > firstRow Then Exit While
                y += PrintLine(g, texts, Font, bounds.Left, y, scale, True)
                index += 1
            End While
            e.HasMorePages = index < m_dataRows.Count
            If sheet IsNot Nothing Then
                g.Dispose()
                e.Graphics.DrawImage(sheet, 0, 0, e.PageBounds.Width, e.PageBounds.Height)
                sheet.Dispose()
            End If
            Return index
        End Function

        ''' <summary>
        ''' Returns the height of one table line; draws it, with cell borders, when draw is True.
        ''' </summary>
        Private Function PrintLine(ByVal g As Graphics, ByVal texts As String(), ByVal lineFont As Font, ByVal left As Single, ByVal top As Single, ByVal scale As Single, ByVal draw As Boolean) As Single
            Dim height As Single = lineFont.GetHeight(g)
            For i As Integer = 0 To texts.Length - 1
                height = Math.Max(height, g.MeasureString(texts(i), lineFont, CInt(m_columns(i).Width * scale)).Height)
            Next
            If Not draw Then Return height
            Dim x As Single = left
            For i As Integer = 0 To texts.Length - 1
                Dim w As Single = m_columns(i).Width * scale
                g.DrawString(texts(i), lineFont, Brushes.Black, New RectangleF(x, top, w, height))
                g.DrawRectangle(Pens.Gray, x, top, w, height)
                x += w
            Next
            Return height
        End Function

#End Region

        ''' <summary>
        ''' The DataGridView inside: Enter on the insertion row commits it instead of moving down.
        ''' </summary>
        Friend Class GridView : Inherits DataGridView
            Friend Owner As GridControl

            Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
                If keyData = Keys.Enter AndAlso Owner.CommitOnEnter() Then Return True
                Return MyBase.ProcessDialogKey(keyData)
            End Function

            Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
                If e.KeyData = Keys.Enter AndAlso Owner.CommitOnEnter() Then Return True
                Return MyBase.ProcessDataGridViewKey(e)
            End Function
        End Class

        ''' <summary>
        ''' Text cell whose in-place editor is a GridTextBox. Wrapped text is measured and painted
        ''' here, as Mono's DataGridView ignores WrapMode.
        ''' </summary>
        Friend Class GridTextCell : Inherits DataGridViewTextBoxCell
            Private Const WrapFlags As TextFormatFlags = TextFormatFlags.WordBreak Or TextFormatFlags.TextBoxControl Or TextFormatFlags.NoPadding

            Protected Overrides Function GetPreferredSize(ByVal graphics As Graphics, ByVal cellStyle As DataGridViewCellStyle, ByVal rowIndex As Integer, ByVal constraintSize As Size) As Size
                Dim preferred As Size = MyBase.GetPreferredSize(graphics, cellStyle, rowIndex, constraintSize)
                If cellStyle.WrapMode <> DataGridViewTriState.True OrElse OwningColumn Is Nothing Then Return preferred
                Dim text As Size = TextRenderer.MeasureText(graphics, Convert.ToString(Value), cellStyle.Font, New Size(OwningColumn.Width - 4, Integer.MaxValue), WrapFlags)
                Return New Size(preferred.Width, Math.Max(preferred.Height, text.Height + 6))
            End Function

            Protected Overrides Sub Paint(ByVal graphics As Graphics, ByVal clipBounds As Rectangle, ByVal cellBounds As Rectangle, ByVal rowIndex As Integer, ByVal cellState As DataGridViewElementStates, ByVal value As Object, ByVal formattedValue As Object, ByVal errorText As String, ByVal cellStyle As DataGridViewCellStyle, ByVal advancedBorderStyle As DataGridViewAdvancedBorderStyle, ByVal paintParts As DataGridViewPaintParts)
                Dim wrap As Boolean = cellStyle.WrapMode = DataGridViewTriState.True
                MyBase.Paint(graphics, clipBounds, cellBounds, rowIndex, cellState, value, formattedValue, errorText, cellStyle, advancedBorderStyle,
                             If(wrap, paintParts And Not DataGridViewPaintParts.ContentForeground, paintParts))
                If Not wrap OrElse (paintParts And DataGridViewPaintParts.ContentForeground) = 0 Then Return
                Dim selected As Boolean = (cellState And DataGridViewElementStates.Selected) <> 0
                Dim bounds As Rectangle = Rectangle.Inflate(cellBounds, -2, -3)
                TextRenderer.DrawText(graphics, Convert.ToString(formattedValue), cellStyle.Font, bounds,
                                      If(selected, cellStyle.SelectionForeColor, cellStyle.ForeColor), WrapFlags)
            End Sub

            Public Overrides ReadOnly Property EditType As Type
                Get
                    Return GetType(Editors.GridTextBox)
                End Get
            End Property

            ''' <summary>
            ''' Mono's text cell shows an editor kept in a private field of its own instead of one
            ''' of EditType, so the field is given a GridTextBox first. .NET has no such field.
            ''' </summary>
            Public Overrides Sub InitializeEditingControl(ByVal rowIndex As Integer, ByVal initialFormattedValue As Object, ByVal dataGridViewCellStyle As DataGridViewCellStyle)
                Dim field As Reflection.FieldInfo = GetType(DataGridViewTextBoxCell).GetField("editingControl", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
                If field IsNot Nothing Then
                    Dim editor As Control = TryCast(field.GetValue(Me), Control)
                    If editor Is Nothing OrElse editor.IsDisposed Then field.SetValue(Me, New Editors.GridTextBox With {.BorderStyle = BorderStyle.None})
                End If
                MyBase.InitializeEditingControl(rowIndex, initialFormattedValue, dataGridViewCellStyle)
            End Sub
        End Class
    End Class
End Namespace

Namespace Global.Xceed.Grid.Editors
    ''' <summary>
    ''' The in-place text editor of grid cells (Text, Cut, Copy, Paste come from TextBox).
    ''' </summary>
    Public Class GridTextBox : Inherits System.Windows.Forms.DataGridViewTextBoxEditingControl
        Private m_prepared As Boolean

        Public Overrides Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean)
            MyBase.PrepareEditingControlForEdit(selectAll)
            m_prepared = True
        End Sub

        ''' <summary>
        ''' The first change after the editor was prepared (typing, or text written by the spell
        ''' checker) is reported to the grid once per edit.
        ''' </summary>
        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If Not m_prepared Then Return
            m_prepared = False
            Dim view As GridControl.GridView = TryCast(EditingControlDataGridView, GridControl.GridView)
            If view IsNot Nothing Then view.Owner.EditorTextChanged()
        End Sub
    End Class
End Namespace

Namespace Global.Xceed.Grid.Collections
    ' Imported by NumberedRowSelector.vb; nothing in it is used by name.
    Public Class NamespaceMarker
    End Class
End Namespace
