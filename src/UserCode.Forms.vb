' Event handlers for the forms of a Foxtable project. DataFormat handlers replace bound values
' with GetDigit's result. AfterLoad handlers close other open forms on the same table, and some
' then filter or reset Tables("订单"). Click handlers move or lock rows, build subtotal trees, build
' the summary table 统计表1 and show it in form 返回, or fill and print Excel templates. Every report
' handler follows one order: configure a builder, Build, point MainTable at 统计表1, open 返回 to it,
' set its TextBox1 hint, then focus MainTable; with Option Compare Text, string checks such as the
' form-name tests ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.Util

Partial Public Module UserCode
    Public Sub DataFormat_0085dee3(ByVal e As Foxtable.BindingEventArgs) '金额_值.DataFormat

        ' The value goes to GetDigit as a string with -2 and a ￥ character, and whatever GetDigit
        ' returns replaces e.Value, so the bound control shows that result instead of the raw
        ' value.
        e.Value = GetDigit(CStr(e.Value), -2, "￥"c)
    End Sub
    Public Sub DataFormat_02665cee(ByVal e As Foxtable.BindingEventArgs) '金额_预算.DataFormat

        ' Same pattern as the handler above; only the second argument differs (8).
        e.Value = GetDigit(CStr(e.Value), 8, "￥"c)
    End Sub
    Public Sub Click_081358ad(ByVal e As Foxtable.ControlEventArgs) '客户.EmpName.Click

        Dim Table As Table

        Dim sg As SubtotalGroup

        Table = Tables("订单")
        ' StopRedraw holds repainting while the groups are rebuilt; the ResumeRedraw at the end
        ' must be reached, and no step between them exits early.
        Table.StopRedraw()
        ' SubtotalGroups keeps what earlier clicks added, so clearing it first stops a second
        ' click from stacking another 客户 group and another total group on the old ones.
        Table.SubtotalGroups.Clear()

        ' These layout settings are set before Subtotal runs so it builds the totals above their
        ' data as a tree; the 雇员 and quarter handlers set the opposite values.
        Table.GroupAboveData = True
        Table.TreeVisible = True
        Table.SpillNode = True

        sg = New SubtotalGroup
        sg.Aggregate = AggregateEnum.Sum
        ' Each distinct 客户 value forms a group, and its value fills {0} in the caption.
        sg.GroupOn = "客户"
        sg.TotalOn = "数量,金额"
        sg.Caption = "{0} 小计"
        Table.SubtotalGroups.Add(sg)

        sg = New SubtotalGroup
        sg.Aggregate = AggregateEnum.Sum
        ' "*" groups the whole table, giving a single 总计 row that sums 数量 and 金额 over every row.
        sg.GroupOn = "*"
        sg.TotalOn = "数量,金额"
        sg.Caption = "总计"
        Table.SubtotalGroups.Add(sg)

        Table.Subtotal()
        ' Tree.Show is called only after Subtotal has built the groups it acts on.
        Table.Grid.Tree.Show(0)

        Table.ResumeRedraw()
    End Sub
    Public Sub AfterLoad_082f7288(ByVal e As Foxtable.FormEventArgs) '订单主窗体.AfterLoad

        Dim Frm As Foxtable.WinForm.Form
        For Each Frm In GlobalProperties.Forms
            ' Closes every other opened form bound to this form's table, except 导航 and this form
            ' itself; the name checks keep the loop from closing the form that is loading.
            If Frm.TableName = e.Form.TableName AndAlso Frm.Opened AndAlso Frm.Name <> "导航" AndAlso Frm.Name <> e.Form.Name Then
                Frm.Close()
            End If
        Next

        Tables("订单").StopRedraw()
        ' Subtotals are cleared before the filter, so rows left over from an earlier subtotal
        ' layout do not stay mixed in with the filtered rows.
        Tables("订单").ClearSubtotal()
        Tables("订单").Filter = "日期 >= #1/1/2010# And 日期 <= #3/31/2010#"

        ' PerformClick raises Click on this form's Button6, so that button's handler runs here
        ' while redraw is still stopped, before ResumeRedraw.
        e.Form.Controls("Button6").PerformClick()
        Tables("订单").ResumeRedraw()
    End Sub
    Public Sub Click_082f7288(ByVal e As Foxtable.ControlEventArgs) '查找.Button6.Click

        ' Focus moves to MainTable only when a Button raised the event; any other sender leaves
        ' focus where it is.
        If TypeOf e.Sender Is Foxtable.WinForm.Button Then
            MainTable.Focus()
        End If
    End Sub
    Public Sub Click_09bcae75(ByVal e As Foxtable.ControlEventArgs) '下一个.Button2.Click

        With Tables("员工")
            ' Position is the index of the current row of 员工, so adding one moves to the next row.
            .Position = .Position + 1
        End With
    End Sub
    Public Sub Click_0a0696f3(ByVal e As Foxtable.ControlEventArgs) '新建.Button1.Click

        Tables("员工").AddNew()
    End Sub
    Public Sub Click_0ad38ca6(ByVal e As Foxtable.ControlEventArgs) '分组统计.Button39.Click

        ' The builder reads the rows of DataTables("订单") and writes its result to a table named
        ' 统计表1; every report handler here uses that same name.
        Dim builder As New GroupTableBuilder("统计表1", DataTables("订单"))

        builder.Groups.AddDef("日期", DateGroupEnum.Year, "年")
        ' Both groups split the same 日期 column, year first and then month, so each result row is
        ' one month of one year.
        builder.Groups.AddDef("日期", DateGroupEnum.Month, "月")

        '统计数量销售
        builder.Totals.AddDef("数量")

        '当月占全年销量比例
        builder.GroupProportion = True

        '生成统计表
        builder.Build()

        ' MainTable is pointed at the new table before 返回 opens, and the Focus call at the end
        ' relies on this assignment.
        MainTable = Tables("统计表1")

        '打开返回窗体到统计表
        Forms("返回").OpenTo("统计表1")
        Forms("返回").Controls("TextBox1").Value = "提示: 统计每个月的产品销量，以及该月销量在当年总销量中所占的比例。"
        MainTable.Focus()
    End Sub
    Public Sub Click_0c560f4a(ByVal e As Foxtable.ControlEventArgs) '上一个.Button7.Click

        With Tables("对帐单")
            ' Same as the row-step handler for 员工, but on 对帐单 and one row backwards.
            .Position = .Position - 1
        End With
    End Sub
    Public Sub Click_0c8fc46a(ByVal e As Foxtable.ControlEventArgs) '统计2.Button28.Click

        Dim builder As New CrossTableBuilder("统计表1", DataTables("订单"))

        '按产品横向分组
        builder.HGroups.AddDef("产品")
        '按年纵向分组
        builder.VGroups.AddDef("日期", DateGroupEnum.Year, "{0}年_销量")

        '统计销量
        builder.Totals.AddDef("数量")
        '开启纵向合计
        builder.VerticalTotal = True
        '开启横向合计
        builder.HorizontalTotal = True
        '开启纵向占比
        builder.VerticalProportion = True

        '生成新表
        builder.Build()

        '自动设置字段宽度
        Tables("统计表1").AutoSizeCols(5)
        MainTable = Tables("统计表1")

        Forms("返回").OpenTo("统计表1")
        Forms("返回").Controls("TextBox1").Value = "提示： 按年统计不同产品的销售数量，以及每个产品在当年总销量中所占的比例。"
        MainTable.Focus()
    End Sub
    Public Sub Click_0cca3ff5(ByVal e As Foxtable.ControlEventArgs) '统计1.Button29.Click

        Dim builder As New CrossTableBuilder("统计表1", DataTables("订单"))

        '按产品横向分组
        builder.HGroups.AddDef("产品")
        '按年和季度纵向分组
        builder.VGroups.AddDef("日期", DateGroupEnum.Year, "{0}年")
        ' Both vertical groups split 日期, year first and then quarter; in each caption {0} takes
        ' that part of the date.
        builder.VGroups.AddDef("日期", DateGroupEnum.Quarter, "{0}季度")

        '统计销量
        builder.Totals.AddDef("数量")
        '按合计排序
        builder.OrderByTotal = True
        '开启纵向合计
        builder.VerticalTotal = True
        '开启横向合计
        builder.HorizontalTotal = True

        '生成新表
        builder.Build()

        '自动设置字段宽度
        Tables("统计表1").AutoSizeCols(10)

        MainTable = Tables("统计表1")

        Forms("返回").OpenTo("统计表1")
        Forms("返回").Controls("TextBox1").Value = "提示： 按季度统计产品销量。"
        MainTable.Focus()
    End Sub
    Public Sub Click_0d591901(ByVal e As Foxtable.ControlEventArgs) '同期增长.Button31.Click

        Dim builder As New GroupTableBuilder("统计表1", DataTables("订单"))
        builder.Groups.AddDef("日期", DateGroupEnum.Year, "年")
        builder.Groups.AddDef("日期", DateGroupEnum.Quarter, "季")

        '统计数量销量和金额
        builder.Totals.AddDef("数量", "", "销量_值")
        ' The third argument names the total column, so the result has 销量_值 and 金额_值 in place of
        ' the source column names.
        builder.Totals.AddDef("金额", "", "金额_值")

        '开启同比增长
        builder.SamePeriodGrowth = True

        '生成统计表
        builder.Build()

        MainTable = Tables("统计表1")

        Forms("返回").OpenTo("统计表1")
        Forms("返回").Controls("TextBox1").Value = "提示: 按季度统计产品销量和金额，以及相对于去年同期的同比增长率。"
        MainTable.Focus()
    End Sub
    Public Sub DataFormat_1036bc3e(ByVal e As Foxtable.BindingEventArgs) '金额变更_值.DataFormat

        e.Value = GetDigit(CStr(e.Value), 0, "￥"c)
    End Sub
    Public Sub Click_11156b44(ByVal e As Foxtable.ControlEventArgs) '锁定.Button4.Click

        With Tables("员工")
            ' Current is Nothing when the table has no current row; the check keeps Locked from
            ' being set on nothing.
            If Not .Current Is Nothing Then
                .Current.Locked = True
            End If
        End With
    End Sub
    Public Sub AfterLoad_12af0ee3(ByVal e As Foxtable.FormEventArgs) '多选表主窗体.AfterLoad

        Dim frm As Foxtable.WinForm.Form
        For Each frm In GlobalProperties.Forms
            ' Unlike the other AfterLoad handlers, this test does not spare 导航, so an open 导航 form
            ' bound to the same table is closed as well.
            If frm.TableName = e.Form.TableName AndAlso frm.Opened AndAlso frm.Name <> e.Form.Name Then
                frm.Close()
            End If
        Next
        With Tables("多值字段")
            ' Selects the first row in column 协调人; the index is looked up by name, so a change in
            ' column order does not break this line.
            .Select(0, .Cols("协调人").Index)
        End With
    End Sub
    Public Sub AfterLoad_14599098(ByVal e As Foxtable.FormEventArgs) '订单附加窗体 1.AfterLoad

        Dim frm As Foxtable.WinForm.Form
        For Each frm In GlobalProperties.Forms
            If frm.TableName = e.Form.TableName AndAlso frm.Opened AndAlso frm.Name <> "导航" AndAlso frm.Name <> e.Form.Name Then
                frm.Close()
            End If
        Next

        Tables("订单").StopRedraw()

        ' Unlike AfterLoad_082f7288, no ClearSubtotal runs before this filter, so any subtotal
        ' layout already on 订单 stays in place.
        Tables("订单").Filter = "日期 >= #1/1/2010# And 日期 <= #3/31/2010#"

        e.Form.Controls("Button6").PerformClick()

        Tables("订单").ResumeRedraw()
    End Sub
    Public Sub Click_14599098(ByVal e As Foxtable.ControlEventArgs) '查找.Button6.Click

        If TypeOf e.Sender Is Foxtable.WinForm.Button Then
            MainTable.Focus()
        End If
    End Sub
    Public Sub AfterLoad_184fba31(ByVal e As Foxtable.FormEventArgs) '带标签订单窗体.AfterLoad

        Dim Frm As Foxtable.WinForm.Form
        For Each Frm In GlobalProperties.Forms
            If Frm.TableName = e.Form.TableName AndAlso Frm.Opened AndAlso Frm.Name <> "导航" AndAlso Frm.Name <> e.Form.Name Then
                Frm.Close()
            End If
        Next

        With Tables("订单")
            .StopRedraw()
            ' An empty Filter shows all rows again, and subtotals are dropped as well, so the form
            ' opens on the plain table.
            .Filter = ""
            .ClearSubtotal()
            .ResumeRedraw()
        End With
    End Sub
    Public Sub AfterLoad_189ac32f(ByVal e As Foxtable.FormEventArgs) '主子分栏窗体.AfterLoad

        Dim Frm As Foxtable.WinForm.Form
        For Each Frm In GlobalProperties.Forms
            If Frm.TableName = e.Form.TableName AndAlso Frm.Opened AndAlso Frm.Name <> "导航" AndAlso Frm.Name <> e.Form.Name Then
                Frm.Close()
            End If
        Next
        With Tables("订单")
            .StopRedraw()
            .Filter = ""
            .ClearSubtotal()
            .ResumeRedraw()
        End With
    End Sub
    Public Sub Click_1b3ea747(ByVal e As Foxtable.ControlEventArgs) '交叉备注.Button69.Click

        Dim sReport As String


        ' Same cross table as the 统计2 handler, plus HorizontalProportion, which adds the second
        ' share that the hint text below describes.
        Dim builder As New CrossTableBuilder("统计表1", DataTables("订单"))

        '按产品横向分组
        builder.HGroups.AddDef("产品")
        '按年纵向分组
        builder.VGroups.AddDef("日期", DateGroupEnum.Year, "{0}年_销量")

        '统计销量
        builder.Totals.AddDef("数量")
        '开启纵向合计
        builder.VerticalTotal = True
        '开启横向合计
        builder.HorizontalTotal = True
        '开启纵向占比
        builder.VerticalProportion = True
        '开启横向占比
        builder.HorizontalProportion = True

        '生成新表
        builder.Build()

        '自动设置字段宽度
        Tables("统计表1").AutoSizeCols(5)
        MainTable = Tables("统计表1")

        Forms("返回").OpenTo("统计表1")

        sReport = "1、按年统计不同产品的销量，并计算出某年某产品的销量，在该年总销量中所占的比例，以及在该产品历年累计销量所占的比例。" & vbCrLf
        sReport &= "2、例如2009年PD01的销售量为89911，占2009年总销售量的17.78%，占PD01历年累计销售量的46.36%。"

        Forms("返回").Controls("TextBox1").Value = sReport
        MainTable.Focus()
    End Sub
    Public Sub AfterLoad_1bc9cc5a(ByVal e As Foxtable.FormEventArgs) '带标签的多选表主窗体.AfterLoad

        Dim Frm As Foxtable.WinForm.Form
        For Each Frm In GlobalProperties.Forms
            If Frm.TableName = e.Form.TableName AndAlso Frm.Opened AndAlso Frm.Name <> "导航" AndAlso Frm.Name <> e.Form.Name Then
                ' This handler only closes the other forms; it leaves the filter and the subtotals
                ' of 订单 as they are.
                Frm.Close()
            End If
        Next
    End Sub
    Public Sub Click_1be3542e(ByVal e As Foxtable.ControlEventArgs) '出库单.Button43.Click

        ' The handler returns before any file is written when the net20sp1 check reports False;
        ' the function of that name at the end of this module compares the runtime version.
        If Functions.Execute("net20sp1") = False Then Return

        ' The Book is loaded from the template under Attachments, filled by Build, and saved under
        ' Reports; Save must come before Workbooks.Open, because Excel reads the saved file from
        ' disk.
        Dim Book As New Foxtable.XLS.Book(ProjectPath & "Attachments\出库单.xls")

        Dim FilePath As String = ProjectPath & "Reports\出库单.xls"


        Book.Build()
        Book.Save(FilePath)

        Dim App As Microsoft.Office.Interop.Excel.Application
        App = New Microsoft.Office.Interop.Excel.ApplicationClass

        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook = App.Workbooks.Open(FilePath)
        ' Excel's Worksheets collection is 1-based, so index 1 is the first sheet of the saved
        ' workbook.
        Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet = xlBook.Worksheets(1)

        xlSheet.PrintOut()

        ' Quit closes the Excel instance that ApplicationClass started for this print job.
        App.Quit()
    End Sub
    Public Sub AfterLoad_1c11498f(ByVal e As Foxtable.FormEventArgs) '订单附加窗体 2.AfterLoad

        Dim Frm As Foxtable.WinForm.Form
        For Each Frm In GlobalProperties.Forms
            If Frm.TableName = e.Form.TableName AndAlso Frm.Opened AndAlso Frm.Name <> "导航" AndAlso Frm.Name <> e.Form.Name Then
                Frm.Close()
            End If
        Next

        '清除过滤的同时，清除小计，以免第二次打开窗体时状态模糊
        With Tables("订单")
            .StopRedraw()
            .Filter = ""
            .ClearSubtotal()
            .ResumeRedraw()
        End With
    End Sub
    Public Sub Click_1ede0761(ByVal e As Foxtable.ControlEventArgs) '客户统计.Button36.Click

        Dim builder As New GroupTableBuilder("统计表1", DataTables("订单"))

        ' A single group on 客户 gives one result row per customer, with sums of 数量 and 金额 and,
        ' through VerticalTotal, a total row.
        builder.Groups.AddDef("客户")

        builder.Totals.AddDef("数量")
        builder.Totals.AddDef("金额")

        builder.VerticalTotal = True

        builder.Build()

        MainTable = Tables("统计表1")

        Forms("返回").OpenTo("统计表1")
        Forms("返回").Controls("TextBox1").Value = "提示: 不同客户的订购数量和金额。"
        MainTable.Focus()
    End Sub
    Public Sub DataFormat_1ee68a24(ByVal e As Foxtable.BindingEventArgs) '运费.DataFormat

        e.Value = GetDigit(CStr(e.Value), 5, "￥"c)
    End Sub
    Public Sub DataFormat_1eee2b82(ByVal e As Foxtable.BindingEventArgs) '客户忠诚等级.DataFormat
        e.Value = GetDigit(CStr(e.Value), 1, "￥"c)
    End Sub
    Public Sub Click_20f847c0(ByVal e As Foxtable.ControlEventArgs) '表格页面预览.Button52.Click

        ' Same steps as the 出库单 handler, with the 分组统计 template, but the sheet is previewed
        ' instead of printed.
        If Functions.Execute("net20sp1") = False Then Return

        Dim Book As New Foxtable.XLS.Book(ProjectPath & "Attachments\分组统计.xls")

        Dim FilePath As String = ProjectPath & "Reports\分组统计.xls"

        Book.Build()
        Book.Save(FilePath)

        Dim App As Microsoft.Office.Interop.Excel.Application
        App = New Microsoft.Office.Interop.Excel.ApplicationClass

        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook = App.Workbooks.Open(FilePath)
        Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet = xlBook.Worksheets(1)

        ' Excel is made visible so the user can see the preview window; Quit follows once
        ' PrintPreview returns.
        App.Visible = True
        xlSheet.PrintPreview()
        App.Quit()
    End Sub
    Public Sub DataFormat_21427081(ByVal e As Foxtable.BindingEventArgs) '金额变更_值.DataFormat

        e.Value = GetDigit(CStr(e.Value), 5, "￥"c)
    End Sub
    Public Sub Click_218448c2(ByVal e As Foxtable.ControlEventArgs) '月度增长.Button32.Click

        Dim builder As New GroupTableBuilder("统计表1", DataTables("订单"))

        builder.Groups.AddDef("日期", DateGroupEnum.Year, "年")
        ' Year then month on 日期 gives the monthly rows that the growth and proportion settings
        ' below work across.
        builder.Groups.AddDef("日期", DateGroupEnum.Month, "月")

        '统计数量销量和金额
        builder.Totals.AddDef("数量", "", "销量_值")
        builder.Totals.AddDef("金额", "", "金额_值")

        '定义销量和金额的月度同比增长率
        builder.SamePeriodGrowth = True

        '定义销量和金额的月度环比增长率
        builder.CircleGrowth = True

        '显示各月销量和金额，占年度总销量的比例
        builder.GroupProportion = True

        '生成统计表
        builder.Build()
        Tables("统计表1").AutoSizeCols(10)
        MainTable = Tables("统计表1")

        Forms("返回").OpenTo("统计表1")
        Forms("返回").Controls("TextBox1").Value = "提示： 统计各月销量和金额，并计算各月销量和金额的环比和同比增长率，以及占全年销量和金额的比例。"
        MainTable.Focus()
    End Sub

    Public Sub Click_239fff8c(ByVal e As Foxtable.ControlEventArgs) '交叉统计.Button51.Click
        Dim sReport As String

        Dim builder As New CrossTableBuilder("统计表1", DataTables("订单"))

        '按雇员横向分组
        builder.HGroups.AddDef("雇员")
        '按产品纵向分组
        builder.VGroups.AddDef("产品", "{0}_数量")

        '统计数量
        builder.Totals.AddDef("数量")
        '开启纵向合计
        builder.VerticalTotal = True
        '开启横向合计
        builder.HorizontalTotal = True
        '开启纵向占比
        builder.VerticalProportion = True
        '开启横向占比
        builder.HorizontalProportion = True

        '生成新表
        builder.Build()

        '自动设置字段宽度
        Tables("统计表1").AutoSizeCols(5)
        MainTable = Tables("统计表1")

        Forms("返回").OpenTo("统计表1")

        sReport = "1、每个雇员销售不同产品的数量，并计算出某雇员销售某产品的数量，在该雇员的总销售量所占的比例，以及在该产品总销售量中所占的比例。" & vbCrLf
        sReport &= "2、例如雇员EP01销售产品PD01的数量是38570，占PD01总销售量的19.89%，占EP01总销售量的19.34%。"

        Forms("返回").Controls("TextBox1").Value = sReport
        MainTable.Focus()
    End Sub
    Public Sub DataFormat_246def51(ByVal e As Foxtable.BindingEventArgs) '预算.DataFormat
        e.Value = GetDigit(CStr(e.Value), 7, "￥"c)
    End Sub
    Public Sub Click_251f9c04(ByVal e As Foxtable.ControlEventArgs) '分组统计预览.Button53.Click

        If Functions.Execute("net20sp1") = False Then Return

        Dim Book As New Foxtable.XLS.Book(ProjectPath & "Attachments\分组统计.xls")

        Dim FilePath As String = ProjectPath & "Reports\分组统计.xls"

        Book.Build()
        Book.Save(FilePath)

        Dim App As Microsoft.Office.Interop.Excel.Application
        App = New Microsoft.Office.Interop.Excel.ApplicationClass

        Dim xlBook As Microsoft.Office.Interop.Excel.Workbook = App.Workbooks.Open(FilePath)
        Dim xlSheet As Microsoft.Office.Interop.Excel.Worksheet = xlBook.Worksheets(1)

        App.Visible = True
        xlSheet.PrintPreview()
        App.Quit()
    End Sub
    Public Sub Click_25cd6674(ByVal e As Foxtable.ControlEventArgs) '分雇员小计.Button57.Click

        Dim Table As Table
        Dim sg As SubtotalGroup

        Table = Tables("订单")
        Table.StopRedraw()
        Table.SubtotalGroups.Clear()

        ' Here totals go below their data with no tree, so the 总计 row of the "*" group ends up
        ' after all other rows.
        Table.GroupAboveData = False
        Table.TreeVisible = False
        Table.SpillNode = True

        sg = New SubtotalGroup
        sg.Aggregate = AggregateEnum.Sum
        sg.GroupOn = "雇员"
        sg.TotalOn = "数量,金额"
        sg.Caption = "{0} 小计"
        Table.SubtotalGroups.Add(sg)

        sg = New SubtotalGroup
        sg.Aggregate = AggregateEnum.Sum
        sg.GroupOn = "*"
        sg.TotalOn = "数量,金额"
        sg.Caption = "总计"
        Table.SubtotalGroups.Add(sg)

        Table.Subtotal()

        Table.ResumeRedraw()

        ' ShowCell runs after ResumeRedraw and scrolls to column 0 of the last row, where the 总计
        ' row sits.
        Table.ShowCell(Table.Rows.Count - 1, 0)
    End Sub
    Public Sub Click_25d42857(ByVal e As Foxtable.ControlEventArgs) '管理员新建.Button10.Click

        Tables("员工").AddNew()
    End Sub
    Public Sub Click_2655d5d3(ByVal e As Foxtable.ControlEventArgs) '季度小计.Button57.Click

        Dim Table As Table
        Dim sg As SubtotalGroup

        Table = Tables("订单")
        Table.StopRedraw()
        Table.SubtotalGroups.Clear()

        Table.GroupAboveData = False
        Table.TreeVisible = False
        Table.SpillNode = True

        sg = New SubtotalGroup
        sg.Aggregate = AggregateEnum.Sum
        sg.GroupOn = "日期"
        sg.TotalOn = "数量,金额"
        sg.Caption = "{0}季度 小计"
        ' This group splits 日期 by quarter, and the next one splits the same column by year; {0}
        ' takes the quarter or the year value in each caption.
        sg.DateGroup = DateGroupEnum.Quarter
        Table.SubtotalGroups.Add(sg)

        sg = New SubtotalGroup
        sg.Aggregate = AggregateEnum.Sum
        sg.GroupOn = "日期"
        sg.TotalOn = "数量,金额"
        sg.Caption = "{0}年 合计"
        sg.DateGroup = DateGroupEnum.Year
        Table.SubtotalGroups.Add(sg)

        sg = New SubtotalGroup
        sg.Aggregate = AggregateEnum.Sum
        ' The whole-table group comes last, after the quarter and year groups, and gives one 总计
        ' row over all the data.
        sg.GroupOn = "*"
        sg.TotalOn = "数量,金额"
        sg.Caption = "总计"
        Table.SubtotalGroups.Add(sg)

        Table.Subtotal()

        Table.ResumeRedraw()
        Table.ShowCell(Table.Rows.Count - 1, 0)
    End Sub
    Public Sub DataFormat_267ada3b(ByVal e As Foxtable.BindingEventArgs) '加班金额.DataFormat
        e.Value = GetDigit(CStr(e.Value), 6, "￥"c)
    End Sub
    ''' <summary>True when the .NET runtime is 2.0 SP1 (2.0.50727.1433) or later; the Excel reports need it.</summary>
    Public Function net20sp1() As Boolean
        ' Version comparison checks Major, Minor, Build and Revision in turn: 2.0.50727.42 falls
        ' short on Revision and gives False, while 4.0.30319.1 wins on Major (4 > 2) and gives
        ' True.
        Return Environment.Version >= New Version(2, 0, 50727, 1433)
    End Function
End Module
