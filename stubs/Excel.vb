' Stand-in of the spreadsheet program (Excel) that the reports open, and of the host's report
' builder. The printer is a device: printing or previewing writes one line to the console.
Namespace Microsoft.Office.Interop.Excel

    Public Interface Application
        ReadOnly Property Workbooks As Workbooks
        Property Visible As Boolean
        Sub Quit()
    End Interface

    Public Class ApplicationClass
        Implements Application

        Public ReadOnly Property Workbooks As New Workbooks Implements Application.Workbooks
        Public Property Visible As Boolean Implements Application.Visible

        Public Sub Quit() Implements Application.Quit
        End Sub
    End Class

    Public Class Workbooks
        Public Function Open(Filename As String) As Workbook
            If Not File.Exists(Filename) Then Throw New FileNotFoundException("Cannot open the workbook.", Filename)
            Return New Workbook With {.FullName = Filename}
        End Function
    End Class

    Public Class Workbook
        Public Property FullName As String

        Public ReadOnly Property Worksheets(Index As Integer) As Worksheet
            Get
                Return New Worksheet With {.Book = Me, .Index = Index}
            End Get
        End Property
    End Class

    Public Class Worksheet
        Friend Book As Workbook, Index As Integer

        Public Sub PrintOut()
            Console.WriteLine("Printed: " & Book.FullName & ", sheet " & Index)
        End Sub

        Public Sub PrintPreview()
            Console.WriteLine("Previewed: " & Book.FullName & ", sheet " & Index)
        End Sub
    End Class
End Namespace

Namespace Foxtable.XLS

    Public Class Book
        Private ReadOnly Template As String
        Private Report As Byte()

        Public Sub New(Template As String)
            Me.Template = Template
        End Sub

        ''' <summary>Fills the template; a template without tags gives the report as it stands.</summary>
        Public Sub Build()
            Report = File.ReadAllBytes(Template)
        End Sub

        Public Sub Save(Path As String)
            Directory.CreateDirectory(IO.Path.GetDirectoryName(Path.Replace("\"c, "/"c)))
            File.WriteAllBytes(Path, Report)
        End Sub
    End Class
End Namespace
