Option Strict On
Option Explicit On
Imports System
Imports System.Collections
Namespace Global.Xceed.Utils
    ' Imported by FSentenceEditor.vb; nothing in it is used. One type avoids warning BC40056.
    Public Class NamespaceMarker
    End Class
End Namespace
Namespace Global.Xceed.Grid
    Public NotInheritable Class Licenser
        Public Shared Property LicenseKey As String
    End Class
    Public Enum AutoHeightMode
        None
        Minimum
        DisplayLines
        AllContent
        Always
    End Enum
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
        Public ReadOnly Property Graphics As System.Drawing.Graphics
            Get
            End Get
        End Property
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
    Public Class Column
        Public Sub New()
        End Sub
        Public Sub New(ByVal fieldName As String)
        End Sub
        Public Sub New(ByVal fieldName As String, ByVal dataType As Type)
        End Sub
        Public Property Title As String
        Public Property Width As Integer
        Public Property Font As System.Drawing.Font
        Public Property VisibleIndex As Integer
        Public Property CanBeGrouped As Boolean
        Public Property CanBeSorted As Boolean
        Public Property SortDirection As SortDirection
        Public ReadOnly Property Index As Integer
            Get
            End Get
        End Property
    End Class
    Public Class ColumnList
        Inherits System.Collections.CollectionBase
        Public Sub Add(ByVal c As Column)
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Column
            Get
            End Get
        End Property
    End Class
    Public Class Cell
        Public Event EnteringEdit(ByVal sender As Object, ByVal e As EnteringEditEventArgs)
        Public Event LeavingEdit(ByVal sender As Object, ByVal e As LeavingEditEventArgs)
        Public Event ValueChanging(ByVal sender As Object, ByVal e As ValueChangingEventArgs)
        Public Property Value As Object
        Public Property BackColor As System.Drawing.Color
        Public ReadOnly Property IsBeingEdited As Boolean
            Get
            End Get
        End Property
        Public ReadOnly Property CurrentEditor As System.Windows.Forms.Control
            Get
            End Get
        End Property
        Public ReadOnly Property CellEditor As System.Windows.Forms.Control
            Get
            End Get
        End Property
    End Class
    Public Class DataCell : Inherits Cell
    End Class
    Public Class InsertionCell : Inherits Cell
    End Class
    Public Class ColumnManagerCell : Inherits Cell
    End Class
    Public Class CellList
        Inherits System.Collections.CollectionBase
        Default Public ReadOnly Property Item(ByVal index As Integer) As Cell
            Get
            End Get
        End Property
    End Class
    Public Class Row
        Implements System.ComponentModel.ISupportInitialize
        Public Property BackColor As System.Drawing.Color
        Public ReadOnly Property IsSelected As Boolean
            Get
            End Get
        End Property
        Public ReadOnly Property IsCurrent As Boolean
            Get
            End Get
        End Property
        Public Sub Remove()
        End Sub
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class
    Public Class CellRow : Inherits Row
        Public ReadOnly Property Cells As CellList
            Get
            End Get
        End Property
        Public Sub EndEdit()
        End Sub
        Public ReadOnly Property IsBeingEdited As Boolean
            Get
            End Get
        End Property
    End Class
    Public Class Group
        Public Function GetSortedDataRows(ByVal recursive As Boolean) As DataRowList
        End Function
    End Class
    Public Class DataRow : Inherits CellRow
        Public Sub New()
        End Sub
        Public Sub New(ByVal rowSelector As RowSelector)
        End Sub
        Public Property AutoHeightMode As AutoHeightMode
        Public Property WordWrap As Boolean
        Public Property Font As System.Drawing.Font
        Public Property ClipPartialLine As Boolean
        Public Property FitHeightToEditors As Boolean
        Public ReadOnly Property Index As Integer
            Get
            End Get
        End Property
        Public ReadOnly Property ParentGroup As Group
            Get
            End Get
        End Property
    End Class
    Public Class InsertionRow : Inherits CellRow
        Public Event EditBegun As EventHandler
        Public Event EditEnded As EventHandler
    End Class
    Public Class ColumnManagerRow : Inherits CellRow
    End Class
    Public Class DataRowList
        Inherits System.Collections.CollectionBase
        Default Public ReadOnly Property Item(ByVal index As Integer) As DataRow
            Get
            End Get
        End Property
        Public Function AddNew() As DataRow
        End Function
        Public Function IndexOf(ByVal row As DataRow) As Integer
        End Function
    End Class
    Public Class RowList
        Inherits System.Collections.CollectionBase
        Public Sub Add(ByVal r As Row)
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As Row
            Get
            End Get
        End Property
    End Class
    Public Class RowSelector
        Public Sub New()
        End Sub
        Protected Sub New(ByVal template As RowSelector, ByVal parentRow As Row)
        End Sub
        Protected Overridable Function CreateInstance(ByVal parentRow As Row) As RowSelector
            Return Nothing
        End Function
        Protected Overridable Sub PaintForeground(ByVal e As GridPaintEventArgs)
        End Sub
        Public Property HorizontalAlignment As HorizontalAlignment
        Public ReadOnly Property Row As Row
            Get
            End Get
        End Property
        Public Property Font As System.Drawing.Font
        Public ReadOnly Property ClientRectangle As System.Drawing.Rectangle
            Get
            End Get
        End Property
        Protected Overridable Function GetForeColorToPaint() As System.Drawing.Color
        End Function
    End Class
    Public Class RowSelectorPane
        Public Property Width As Integer
    End Class
    Public Class GridControl : Inherits System.Windows.Forms.UserControl
        Implements System.ComponentModel.ISupportInitialize
        Public Event DataRowsChanged As EventHandler
        Public Event CurrentCellChanged As EventHandler
        Public Event CurrentColumnChanged As EventHandler
        Public Event FirstVisibleRowChanged As EventHandler
        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
        Public Sub Clear()
        End Sub
        Public Sub Print()
        End Sub
        Public Sub PrintPreview()
        End Sub
        Public ReadOnly Property Columns As ColumnList
            Get
            End Get
        End Property
        Public ReadOnly Property DataRows As DataRowList
            Get
            End Get
        End Property
        Public ReadOnly Property FixedHeaderRows As RowList
            Get
            End Get
        End Property
        Public ReadOnly Property FooterRows As RowList
            Get
            End Get
        End Property
        Public ReadOnly Property SelectedRows As RowList
            Get
            End Get
        End Property
        Public Property CurrentCell As Cell
        Public ReadOnly Property CurrentColumn As Column
            Get
            End Get
        End Property
        Public ReadOnly Property CurrentRow As Row
            Get
            End Get
        End Property
        Public Property DataRowTemplate As DataRow
        Public Property DataSource As Object
        Public ReadOnly Property RowSelectorPane As RowSelectorPane
            Get
            End Get
        End Property
        Public Property ScrollBars As GridScrollBars
        Public Property SelectionMode As System.Windows.Forms.SelectionMode
        Public Property SelectionBackColor As System.Drawing.Color
        Public Property SelectionForeColor As System.Drawing.Color
        Public Property Trimming As System.Drawing.StringTrimming
    End Class
End Namespace
Namespace Global.Xceed.Grid.Editors
    Public Class GridTextBox : Inherits System.Windows.Forms.TextBox
    End Class
End Namespace
Namespace Global.Xceed.Grid.Collections
    ' Imported by NumberedRowSelector.vb; nothing in it is used by name.
    Public Class NamespaceMarker
    End Class
End Namespace
