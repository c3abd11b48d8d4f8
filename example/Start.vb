' Does the host's part: opens the project folder (first argument, else project/) with the event
' code, shows what is open, and closes the project again.
Module Start
    Sub Main(Args As String())
        Foxtable.Project.Open(If(Args.Length > 0, Args(0), "project"), GetType(UserCode))
        For Each Form In Foxtable.Forms
            If Form.Opened Then Console.WriteLine("Open form: " & Form.Name)
        Next
        Console.WriteLine("Main table: " & Foxtable.MainTable.Name)
        Foxtable.Project.Close()
    End Sub
End Module
