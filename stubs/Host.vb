' Stand-in of the host program: its global properties, and the opening and closing of a project
' that the host does for its user. Handlers are the public subs of the project's code module.
Namespace Foxtable

    Public Class Named(Of T)
        Inherits Dictionary(Of String, T)

        Public Shadows Function GetEnumerator() As IEnumerator(Of T)
            Return Values.GetEnumerator()
        End Function
    End Class

    Public Module GlobalProperties
        Public ReadOnly Forms As New Named(Of WinForm.Form)
        Public ReadOnly Tables As New Named(Of Table)
        Public ReadOnly DataTables As New Named(Of DataTable)
        Public MarkModifedCell As Boolean = True
        Public ProjectPath As String
        Friend CurrentMainTable As Table
        Friend FocusedTable As Table

        Public Property MainTable As Table
            Get
                Return CurrentMainTable
            End Get
            Set(value As Table)
                Project.Raise("MainTableChanging", New MaintableChangingEventArgs With {.OldTableName = If(CurrentMainTable?.Name, ""), .NewTableName = value.Name})
                CurrentMainTable = value
                Project.Raise("MainTableChanged")
            End Set
        End Property

        Public Function GetImage(File As String) As Image
            Return Image.FromFile(Path.Combine(ProjectPath, "Images", File))
        End Function
    End Module

    Public NotInheritable Class Functions
        ''' <summary>Runs the project's own function of that name and returns its result.</summary>
        Public Shared Function Execute(Name As String, ParamArray Args() As Object) As Object
            Return Project.Raise(Name, Args)
        End Function
    End Class

    Public NotInheritable Class Project
        Private Shared Code As Type, Layout As XDocument
        Private Shared ReadOnly Unloaded As New List(Of XElement)

        ''' <summary>Calls the handler of that name; one without parameters gets no arguments, a missing one is skipped.</summary>
        Friend Shared Function Raise(Handler As String, ParamArray Args() As Object) As Object
            Dim Method = If(Handler Is Nothing, Nothing, Code.GetMethod(Handler))
            If Method Is Nothing Then Return Nothing
            Return Method.Invoke(Nothing, If(Method.GetParameters().Length = 0, Nothing, Args))
        End Function

        ''' <summary>Reads Layout.xml and Data.xml of the folder, loads each table through BeforeLoadInnerTable, binds the forms, raises AfterOpenProject.</summary>
        Public Shared Sub Open(Folder As String, Code As Type)
            Project.Code = Code
            ProjectPath = Path.GetFullPath(Folder).TrimEnd(Path.DirectorySeparatorChar) & Path.DirectorySeparatorChar
            Forms.Clear() : Tables.Clear() : DataTables.Clear() : Unloaded.Clear()
            CurrentMainTable = Nothing : FocusedTable = Nothing : MarkModifedCell = True
            Layout = XDocument.Load(ProjectPath & "Layout.xml")
            Dim Data = XDocument.Load(ProjectPath & "Data.xml")
            For Each t In Layout.Root.<Table>
                Dim dt As New DataTable(t.@Name)
                For Each c In t.@Cols.Split(","c)
                    Dim p = c.Split(":"c)
                    dt.Columns.Add(p(0), Type.GetType("System." & If(p.Length > 1, p(1), "String")))
                Next
                dt.Columns.Add("_Identify", GetType(Integer)).AutoIncrement = True
                dt.Columns.Add("_Locked", GetType(Boolean)).DefaultValue = False
                For Each r In Data.Root.Elements(dt.TableName)
                    Dim Row = dt.NewRow()
                    For Each a In r.Attributes
                        Row(a.Name.LocalName) = a.Value
                    Next
                    dt.Rows.Add(Row)
                Next
                Dim e As New BeforeLoadInnerTableEventArgs With {.DataTableName = dt.TableName, .Filter = ""}
                Raise("BeforeLoadInnerTable", e)
                If e.Filter <> "" Then
                    For Each Row In dt.Select("Not (" & e.Filter & ")")
                        Unloaded.Add(ToElement(Row))
                        dt.Rows.Remove(Row)
                    Next
                End If
                dt.AcceptChanges()
                DataTables(dt.TableName) = dt
                Tables(dt.TableName) = New Table(dt.TableName, dt)
                Tables(dt.TableName).Cols.Frozen = CInt(If(t.@Frozen, "0"))
            Next
            For Each f In Layout.Root.<Form>
                Dim Form As New WinForm.Form With {.Name = f.@Name, .TableName = f.@Table, .AfterLoad = f.@AfterLoad}
                For Each c In f.Elements
                    Select Case c.Name.LocalName
                        Case "Button" : Form.Controls(c.@Name) = New WinForm.Button With {.Form = Form, .Click = c.@Click}
                        Case "TextBox" : Form.Controls(c.@Name) = New WinForm.TextBox
                        Case "PictureBox" : Form.Controls(c.@Name) = New WinForm.PictureBox
                        Case "Table"
                            Dim Control As New Table(Form.Name & "_" & c.@Name, DataTables(c.@Table)) With {.PositionChanged = c.@PositionChanged}
                            Form.Controls(c.@Name) = Control
                            Tables(Control.Name) = Control
                    End Select
                Next
                Forms(Form.Name) = Form
            Next
            Raise("AfterOpenProject")
        End Sub

        ''' <summary>Raises BeforeCloseProject and writes the tables back to Data.xml unless SkipSave.</summary>
        Public Shared Sub Close()
            Dim e As New BeforeCloseProjectEventArgs
            Raise("BeforeCloseProject", e)
            If e.SkipSave Then Return
            Dim Rows = Layout.Root.<Table>.SelectMany(Function(t) DataTables(t.@Name).Rows.Cast(Of DataRow)().Select(AddressOf ToElement))
            Call New XElement("Data", Rows, Unloaded).Save(ProjectPath & "Data.xml")
        End Sub

        Private Shared Function ToElement(Row As DataRow) As XElement
            Dim Values = Row.Table.Columns.Cast(Of DataColumn)().Where(Function(c) Not IsDBNull(Row(c)))
            Return New XElement(Row.Table.TableName, Values.Select(Function(c) New XAttribute(c.ColumnName, Row(c))))
        End Function
    End Class

    Public Module Util
        ''' <summary>The digit of the amount at Place (0 units, n tens to the n, -1 and -2 the decimals);
        ''' Symbol one place above the highest digit, "" above that and for a blank value.</summary>
        Public Function GetDigit(Value As String, Place As Integer, Symbol As Char) As String
            If Trim(Value) = "" Then Return ""
            Dim Digits As String = Math.Abs(Math.Round(CDec(Value), 2) * 100).ToString("000")
            Dim Index As Integer = Digits.Length - 3 - Place
            If Index >= 0 Then Return Digits(Index)
            If Index = -1 Then Return Symbol
            Return ""
        End Function
    End Module

    Public Class BeforeLoadInnerTableEventArgs
        Public Property DataTableName As String
        Public Property Filter As String
    End Class

    Public Class BeforeCloseProjectEventArgs
        Public Property SkipSave As Boolean
    End Class

    Public Class MaintableChangingEventArgs
        Public Property OldTableName As String
        Public Property NewTableName As String
    End Class
End Namespace
