''' <summary>
''' Each case clicks a report button with console output captured. It then expects the workbook
''' under Reports in the project copy and a single line saying the workbook was printed or
''' previewed, sheet 1. The Finally block restores the console even if the click throws.
''' </summary>
Public Class ReportTests
    <Theory>
    <InlineData("出库单", "出库单", "Printed")>
    <InlineData("表格页面预览", "分组统计", "Previewed")>
    <InlineData("分组统计预览", "分组统计", "Previewed")>
    Sub ReportButtonsSaveAndShowTheReport(Button As String, Report As String, Shown As String)
        Dim Folder = OpenProject()
        Dim Output As New StringWriter, Console = System.Console.Out
        System.Console.SetOut(Output)
        Try
            Click(Button)
        Finally
            System.Console.SetOut(Console)
        End Try
        Assert.True(File.Exists(Path.Combine(Folder, "Reports", Report & ".xls")))
        Assert.Equal(Shown & ": " & ProjectPath & "Reports\" & Report & ".xls, sheet 1", Output.ToString().TrimEnd())
    End Sub
End Class
