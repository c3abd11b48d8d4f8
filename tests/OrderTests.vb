''' <summary>
''' Drives the order, staff and multi-value parts of the sample project through their buttons and
''' forms, then checks the state the handlers leave on the stub tables and forms. Each test starts
''' from OpenProject, so clicks act on a fresh copy. Several checks depend on the sample data and on
''' the stub Table, where an out-of-range Position is ignored and Current is Nothing when no row is
''' visible.
''' </summary>
Public Class OrderTests
    ''' <summary>
    ''' Renders each group as GroupOn, then the first letter of its DateGroup name, then Caption,
    ''' comma-joined in list order: a quarter group on 日期 captioned {0}季度 小计 gives 日期Q{0}季度 小计, and
    ''' a group with DateGroup None gives N.
    ''' </summary>
    Private Shared Function Groups() As String
        Return String.Join(",", Tables("订单").SubtotalGroups.Select(Function(g) g.GroupOn & g.DateGroup.ToString()(0) & g.Caption))
    End Function

    <Fact>
    Sub SubtotalButtonsReplaceTheGroups()
        OpenProject()
        Dim Orders = Tables("订单")
        Click("客户")
        Assert.Equal("客户N{0} 小计,*N总计", Groups())
        Assert.True(Orders.GroupAboveData AndAlso Orders.TreeVisible AndAlso Orders.SpillNode AndAlso Orders.Subtotaled AndAlso Orders.Redraw)
        Click("分雇员小计")
        Assert.Equal("雇员N{0} 小计,*N总计", Groups())
        Assert.False(Orders.GroupAboveData OrElse Orders.TreeVisible)
        Click("季度小计")
        ' A second click must leave the same three groups, so the button replaces SubtotalGroups
        ' rather than adding to them.
        Click("季度小计")
        Assert.Equal("日期Q{0}季度 小计,日期Y{0}年 合计,*N总计", Groups())
        Assert.True(Orders.SpillNode AndAlso Orders.Subtotaled AndAlso Orders.Redraw)
    End Sub

    <Fact>
    Sub OpeningAnOrderFormClosesTheOtherOrderForms()
        OpenProject()
        Dim Orders = Tables("订单")
        For Each Name In {"订单主窗体", "带标签订单窗体", "订单附加窗体 1", "主子分栏窗体", "订单附加窗体 2"}
            Click("客户")
            Orders.Filter = "数量 > 1000"
            Forms(Name).Open()
            Assert.Equal({"导航", Name}, Forms.Values.Where(Function(f) f.Opened AndAlso f.TableName = "订单").Select(Function(f) f.Name))
            Assert.True(Orders.Redraw)
            If Name.StartsWith("订单") AndAlso Not Name.EndsWith("2") Then
                Assert.True(Orders.Focused)
                ' The first quarter of 2010, both ends included.
                Assert.Equal({"2010-01-01", "2010-03-31"}, Orders.Rows.Cast(Of DataRowView).Select(Function(r) CDate(r("日期")).ToString("yyyy-MM-dd")))
            Else
                ' Six is every row of 订单 in the sample data, so these forms drop the 数量 > 1000
                ' filter and the customer subtotal set just before.
                Assert.Equal(6, Orders.Rows.Count)
                Assert.False(Orders.Subtotaled)
            End If
        Next
    End Sub

    <Fact>
    Sub OpeningAMultiValueFormSelectsTheCoordinator()
        OpenProject()
        Forms("带标签的多选表主窗体").Open()
        Forms("多选表主窗体").Open()
        Assert.False(Forms("带标签的多选表主窗体").Opened)
        Assert.True(Forms("导航").Opened)
        Assert.Equal(0, Tables("多值字段").RowSel)
        Assert.Equal(1, Tables("多值字段").ColSel)
    End Sub

    <Fact>
    Sub FindFocusesTheMainTableOnlyForAButton()
        OpenProject()
        Forms("订单附加窗体 1").Open()
        Assert.True(Tables("订单").Focused)
        MainTable = Tables("员工")
        Click("Button6", "订单主窗体")
        Assert.True(Tables("员工").Focused)
        MainTable = Tables("订单")
        UserCode.Click_082f7288(New Foxtable.ControlEventArgs With {.Sender = New WinForm.TextBox, .Form = Forms("订单主窗体")})
        UserCode.Click_14599098(New Foxtable.ControlEventArgs With {.Sender = New WinForm.TextBox, .Form = Forms("订单附加窗体 1")})
        ' Called with a TextBox as sender, neither handler moves the focus back to the main table
        ' 订单.
        Assert.True(Tables("员工").Focused)
    End Sub

    <Fact>
    Sub RecordButtonsMoveAddAndLock()
        OpenProject()
        Dim Staff = Tables("员工"), Statement = Tables("对帐单")
        Click("下一个")
        Click("下一个")
        Click("下一个")
        ' Three clicks from 0 stop at 2. 员工 starts with three rows (the two additions below make
        ' five), so the Position setter ignores the third move, to 3.
        Assert.Equal(2, Staff.Position)
        Statement.Position = 1
        Click("上一个")
        Click("上一个")
        Assert.Equal(0, Statement.Position)
        Click("新建")
        Click("管理员新建")
        Assert.Equal(5, Staff.Rows.Count)
        Assert.Equal(4, Staff.Position)
        Click("锁定")
        Assert.True(Staff.Current.Locked)
        Assert.True(CBool(DataTables("员工").Rows(4)("_Locked")))
    End Sub

    <Fact>
    Sub LockWithoutACurrentRowLocksNothing()
        OpenProject()
        ' No row passes this filter, so Current is Nothing and the lock has no row to act on.
        Tables("员工").Filter = "姓名 = '无'"
        Click("锁定")
        Assert.DoesNotContain(True, DataTables("员工").Select().Select(Function(r) CBool(r("_Locked"))))
    End Sub
End Class
