' Stand-in of the host's tables: a DataTable holds the rows, a Table is the grid that shows a view
' of them (the main tables, and the table controls on forms).
Namespace Foxtable

    Public Class DataTable
        Inherits System.Data.DataTable

        Public Sub New(Name As String)
            MyBase.New(Name)
            Locale = Globalization.CultureInfo.InvariantCulture
        End Sub

        ''' <summary>The distinct values of the column among the rows that the filter keeps, joined by "|".</summary>
        Public Function GetComboListString(Col As String, Filter As String, Sort As String) As String
            Dim Values = New DataView(Me, Filter, Sort, DataViewRowState.CurrentRows).ToTable(True, Col).Rows
            Return String.Join("|", Values.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
        End Function
    End Class

    Public Class Table
        Private Index As Integer

        Public ReadOnly Property Name As String
        Public ReadOnly Property Rows As DataView
        Public ReadOnly Property Cols As New Cols
        Public ReadOnly Property SubtotalGroups As New List(Of SubtotalGroup)
        Public ReadOnly Property Grid As New Grid
        Public Property GroupAboveData As Boolean
        Public Property TreeVisible As Boolean
        Public Property SpillNode As Boolean
        ''' <summary>What the grid shows: whether it repaints, whether subtotals are applied, the selected cell.</summary>
        Public ReadOnly Property Redraw As Boolean = True
        Public ReadOnly Property Subtotaled As Boolean
        Public ReadOnly Property RowSel As Integer
        Public ReadOnly Property ColSel As Integer
        Friend PositionChanged As String

        Public Sub New(Name As String, Source As DataTable)
            _Name = Name
            _Rows = New DataView(Source)
            For Each c As DataColumn In Source.Columns
                Cols(c.ColumnName) = New Col With {.Index = c.Ordinal}
            Next
        End Sub

        ''' <summary>A new filter changes the rows under the current position, so it raises the control's PositionChanged.</summary>
        Public Property Filter As String
            Get
                Return Rows.RowFilter
            End Get
            Set(value As String)
                Rows.RowFilter = value
                Project.Raise(PositionChanged, New TableEventArgs With {.Table = Me})
            End Set
        End Property

        ''' <summary>A move outside the rows is ignored; a move raises the control's PositionChanged.</summary>
        Public Property Position As Integer
            Get
                Return Index
            End Get
            Set(value As Integer)
                If value < 0 OrElse value >= Rows.Count Then Return
                Index = value
                Project.Raise(PositionChanged, New TableEventArgs With {.Table = Me})
            End Set
        End Property

        Public ReadOnly Property Current As Row
            Get
                If Index >= Rows.Count Then Return Nothing
                Return New Row With {.DataRow = Rows(Index).Row}
            End Get
        End Property

        Public ReadOnly Property Focused As Boolean
            Get
                Return FocusedTable Is Me
            End Get
        End Property

        Public Sub AddNew()
            Rows.Table.Rows.Add(Rows.Table.NewRow())
            Position = Rows.Count - 1
        End Sub

        Public Sub [Select](Row As Integer, Col As Integer)
            _RowSel = Row
            _ColSel = Col
        End Sub

        Public Sub Focus()
            FocusedTable = Me
        End Sub

        Public Sub StopRedraw()
            _Redraw = False
        End Sub

        Public Sub ResumeRedraw()
            _Redraw = True
        End Sub

        ''' <summary>
        ''' Only sets the Subtotaled flag and builds nothing from SubtotalGroups, whereas the host's
        ''' Subtotal adds the group and total rows to the grid.
        ''' </summary>
        Public Sub Subtotal()
            _Subtotaled = True
        End Sub

        Public Sub ClearSubtotal()
            _Subtotaled = False
        End Sub

        ''' <summary>Scrolling and column widths are the screen's business.</summary>
        Public Sub ShowCell(Row As Integer, Col As Integer)
        End Sub

        Public Sub AutoSizeCols(Padding As Integer)
        End Sub
    End Class

    Public Class Row
        Friend DataRow As DataRow

        Default Public ReadOnly Property Item(Col As String) As Object
            Get
                Return DataRow(Col)
            End Get
        End Property

        Public Property Locked As Boolean
            Get
                Return CBool(DataRow("_Locked"))
            End Get
            Set(value As Boolean)
                DataRow("_Locked") = value
            End Set
        End Property
    End Class

    Public Class Cols
        Inherits Dictionary(Of String, Col)

        ''' <summary>
        ''' Only stored here, whereas in the host this is the count of leading columns kept fixed
        ''' while the grid scrolls.
        ''' </summary>
        Public Property Frozen As Integer
    End Class

    Public Class Col
        Public Property Index As Integer
        Public Property ComboList As String
    End Class

    Public Class Grid
        Public ReadOnly Property Tree As New GridTree
    End Class

    Public Class GridTree
        Public Sub Show(Level As Integer)
        End Sub
    End Class

    Public Enum AggregateEnum
        Sum
    End Enum

    Public Enum DateGroupEnum
        None
        Year
        Quarter
        Month
    End Enum

    Public Class SubtotalGroup
        Public Property Aggregate As AggregateEnum
        Public Property GroupOn As String
        Public Property TotalOn As String
        Public Property Caption As String
        Public Property DateGroup As DateGroupEnum
    End Class

    Public Class TableEventArgs
        Public Property Table As Table
    End Class
End Namespace
