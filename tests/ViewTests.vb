''' <summary>
''' Checks display-format handlers called directly, the statistics buttons that rebuild 统计表1, and
''' the drop-down window form, all on the sample data.
''' </summary>
Public Class ViewTests
    ''' <summary>
    ''' Runs a formatting handler on fresh args and returns the Value it leaves, which is what the
    ''' cell would show.
    ''' </summary>
    Private Shared Function Shown(Handler As Action(Of BindingEventArgs), Value As Object) As Object
        Dim e As New BindingEventArgs With {.Value = Value}
        Handler(e)
        Return e.Value
    End Function

    <Fact>
    Sub AmountsShowOneDigitPerPlace()
        ' For one fixed place, the handler shows the digit there, or a ￥ when the leading digit
        ' sits just right of it: 123456 has a 1 there; 12345.6 is one digit short, so it gets ￥;
        ' 1234.56 and a non-number get nothing.
        Assert.Equal("1", Shown(AddressOf UserCode.DataFormat_1ee68a24, 123456D))
        Assert.Equal("￥", Shown(AddressOf UserCode.DataFormat_1ee68a24, 12345.6D))
        Assert.Equal("", Shown(AddressOf UserCode.DataFormat_1ee68a24, 1234.56D))
        Assert.Equal("", Shown(AddressOf UserCode.DataFormat_1ee68a24, ""))
        Assert.Equal("6", Shown(AddressOf UserCode.DataFormat_0085dee3, 1234.56D))
    End Sub

    ''' <summary>
    ''' Checks that the statistics went to 统计表1, shown as the focused main table with 返回 open on it,
    ''' and returns the first row that matches the filter; when no row matches, indexing throws.
    ''' </summary>
    Private Shared Function Report(Key As String) As Object()
        Assert.Equal("统计表1", MainTable.Name)
        Assert.True(MainTable.Focused)
        Assert.True(Forms("返回").Opened)
        Assert.Equal("统计表1", Forms("返回").TableName)
        Return DataTables("统计表1").Select(Key)(0).ItemArray
    End Function

    <Fact>
    Sub GroupStatisticsReplaceTheReport()
        OpenProject()
        Click("分组统计")
        Assert.StartsWith("提示: 统计每个月", CStr(Forms("返回").Controls("TextBox1").Value))
        Assert.Equal({"2009", "5", 30D}, Report("年 = '2009' And 月 = '5'"))
        Click("客户统计")
        Assert.Equal({"CS01", 90D, 900.5D}, Report("客户 = 'CS01'"))
    End Sub

    <Fact>
    Sub CrossStatisticsHaveAColumnPerYear()
        OpenProject()
        Click("统计2")
        Assert.StartsWith("提示： 按年统计", CStr(Forms("返回").Controls("TextBox1").Value))
        Assert.Equal({"PD01", 15D, 80D}, Report("产品 = 'PD01'"))
        Assert.Equal({"产品", "2009年_销量", "2010年_销量"}, DataTables("统计表1").Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName))
    End Sub

    <Fact>
    Sub DropDownShowsTheRowAndTakesItsName()
        OpenProject()
        Dim Window = Forms("下拉窗口")
        Window.Open()
        Tables("下拉窗口_Table1").Position = 1
        Assert.Equal(2, CType(Window.Controls("PictureBox1"), WinForm.PictureBox).Image.Width)
        Assert.Equal("财务部", CType(Window.Controls("TextBox1"), WinForm.TextBox).Value)
        UserCode.DoubleClick(New RowColEventArgs)
        Assert.Equal("李四", Window.DropDownBox.Value)
        Assert.False(Window.Opened)

        Window.Open()
        Tables("下拉窗口_Table1").Filter = "姓名 = '无'"
        ' With no row left, the text box keeps the department of the earlier row, and after the
        ' double-click the box still holds 李四.
        Assert.Equal("财务部", CType(Window.Controls("TextBox1"), WinForm.TextBox).Value)
        UserCode.DoubleClick(New RowColEventArgs)
        Assert.Equal("李四", Window.DropDownBox.Value)
        Assert.False(Window.Opened)
    End Sub
End Class
