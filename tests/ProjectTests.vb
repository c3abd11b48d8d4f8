''' <summary>
''' Checks what opening and closing the sample project do, and how switching MainTable changes
''' settings, lists and forms.
''' </summary>
Public Class ProjectTests
    <Fact>
    Sub OpeningShowsTheNavigationOnOrdersAndTheHint()
        OpenProject()
        Assert.True(Forms("导航").Opened)
        Assert.Equal(0, Tables("员工").Cols.Frozen)
        Assert.Equal("订单", MainTable.Name)
        ' The title of the hint box, read by the timer in OpenProject before it closes the box.
        Assert.Equal("功能演示", MessageShown)
    End Sub

    <Fact>
    Sub OnlyTheDynamicTableLoadsItsNegativeRows()
        OpenProject()
        ' Only 动态加载 holds rows with a negative _Identify, here -2 and -1, while 订单 keeps its six
        ' stored rows.
        Assert.Equal({-2, -1}, DataTables("动态加载").Select().Select(Function(r) CInt(r("_Identify"))))
        Assert.Equal(6, DataTables("订单").Rows.Count)
    End Sub

    <Fact>
    Sub SwitchingTheMainTable()
        OpenProject()
        MarkModifedCell = True
        MainTable = Tables("员工")
        Assert.True(MarkModifedCell)
        MainTable = Tables("订单")
        Assert.False(MarkModifedCell)
        Assert.Equal("广东|湖南", Tables("级联列表").Cols("省").ComboList)

        Tables("级联列表").Cols("省").ComboList = ""
        MainTable = Tables("级联列表")
        ' Switching to 级联列表 does not rebuild a list that was cleared.
        Assert.Equal("", Tables("级联列表").Cols("省").ComboList)

        Click("分组统计")
        Assert.True(Forms("返回").Opened)
        MainTable = Tables("订单")
        Assert.False(Forms("返回").Opened)
    End Sub

    <Fact>
    Sub ClosingDoesNotSaveChanges()
        Dim Folder = OpenProject()
        Dim Before = File.ReadAllText(Path.Combine(Folder, "Data.xml"))
        DataTables("订单").Rows(0)("客户") = "CS99"
        Project.Close()
        Assert.Equal(Before, File.ReadAllText(Path.Combine(Folder, "Data.xml")))
    End Sub
End Class
