' Stand-in of the host's statistics builders: they keep the definitions that the code gives and
' build a table of sums; the flags for proportions, growth, totals and order are kept, not computed.
Namespace Foxtable

    Public Class Def
        Public Name As String, DateGroup As DateGroupEnum, Pattern As String

        ''' <summary>The value that a source row has for this definition: the column's value, or its year, quarter or month.</summary>
        Friend Function Key(Row As DataRow) As Object
            Select Case DateGroup
                Case DateGroupEnum.Year : Return CDate(Row(Name)).Year
                Case DateGroupEnum.Quarter : Return (CDate(Row(Name)).Month + 2) \ 3
                Case DateGroupEnum.Month : Return CDate(Row(Name)).Month
            End Select
            Return Row(Name)
        End Function
    End Class

    Public Class Defs
        Inherits List(Of Def)

        ''' <summary>Pattern names the result column ({0} takes the value for vertical groups); without one the column's name is used.</summary>
        Public Sub AddDef(Name As String, Optional Caption As String = "", Optional Pattern As String = "")
            AddDef(Name, DateGroupEnum.None, If(Pattern = "", Caption, Pattern))
        End Sub

        Public Sub AddDef(Name As String, DateGroup As DateGroupEnum, Pattern As String)
            Add(New Def With {.Name = Name, .DateGroup = DateGroup, .Pattern = If(Pattern = "", Name, Pattern)})
        End Sub
    End Class

    Public Class GroupTableBuilder
        Protected ReadOnly Name As String, Source As DataTable
        Public ReadOnly Property Groups As New Defs
        Public ReadOnly Property Totals As New Defs
        Public Property GroupProportion As Boolean
        Public Property VerticalTotal As Boolean
        Public Property SamePeriodGrowth As Boolean
        Public Property CircleGrowth As Boolean

        Public Sub New(Name As String, Source As DataTable)
            Me.Name = Name
            Me.Source = Source
        End Sub

        Public Overridable Sub Build()
            Build(Groups, New Defs)
        End Sub

        ''' <summary>One row per value of the row groups, one column per group and per total, or per value of the column groups.</summary>
        Protected Sub Build(RowGroups As Defs, ColGroups As Defs)
            Dim Result As New DataTable(Name)
            Dim Found As New Dictionary(Of String, DataRow)
            For Each d In RowGroups
                Result.Columns.Add(d.Pattern)
            Next
            For Each r As DataRow In Source.Rows
                Dim Keys = RowGroups.Select(Function(d) d.Key(r)).ToArray()
                Dim Id = String.Join(vbTab, Keys)
                If Not Found.ContainsKey(Id) Then Found(Id) = Result.Rows.Add(Keys)
                Dim Row = Found(Id)
                Dim Cross = String.Join("_", ColGroups.Select(Function(d) String.Format(d.Pattern, d.Key(r))))
                For Each t In Totals
                    Dim Col = If(ColGroups.Count = 0, t.Pattern, Cross)
                    If Not Result.Columns.Contains(Col) Then Result.Columns.Add(Col, GetType(Decimal))
                    Row(Col) = If(IsDBNull(Row(Col)), 0D, Row(Col)) + CDec(r(t.Name))
                Next
            Next
            DataTables(Name) = Result
            Tables(Name) = New Table(Name, Result)
        End Sub
    End Class

    Public Class CrossTableBuilder
        Inherits GroupTableBuilder
        Public ReadOnly Property HGroups As New Defs
        Public ReadOnly Property VGroups As New Defs
        Public Property HorizontalTotal As Boolean
        Public Property VerticalProportion As Boolean
        Public Property HorizontalProportion As Boolean
        Public Property OrderByTotal As Boolean

        Public Sub New(Name As String, Source As DataTable)
            MyBase.New(Name, Source)
        End Sub

        Public Overrides Sub Build()
            Build(HGroups, VGroups)
        End Sub
    End Class
End Namespace
