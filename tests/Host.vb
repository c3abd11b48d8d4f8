' The host's part in the tests: each test opens a fresh copy of project/, and the hint message box
' that opening shows is closed from a timer. The tests share the host's state, so they run one by one.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Host
    Public MessageShown As String

    Function OpenProject() As String
        Dim Source = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "../../../../project"))
        Dim Folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        For Each f In Directory.GetFiles(Source, "*", SearchOption.AllDirectories)
            Dim Copy = Folder & f.Substring(Source.Length)
            Directory.CreateDirectory(Path.GetDirectoryName(Copy))
            File.Copy(f, Copy)
        Next
        MessageShown = Nothing
        Using Timer As New Timer With {.Interval = 50, .Enabled = True}
            AddHandler Timer.Tick, Sub()
                                       If Application.OpenForms.Count = 0 Then Return
                                       MessageShown = Application.OpenForms(0).Text
                                       Application.OpenForms(0).Close()
                                   End Sub
            Project.Open(Folder, GetType(UserCode))
        End Using
        Return Folder
    End Function

    Sub Click(Button As String, Optional Form As String = "导航")
        Forms(Form).Controls(Button).PerformClick()
    End Sub
End Module
