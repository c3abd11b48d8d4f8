' Event handlers for a Foxtable project that filter one table's rows as they load, set up forms
' and the main table when the project opens, react to main-table switches through the global
' MainTable and MarkModifedCell settings, and skip saving on close. Option Compare Text makes
' every table-name comparison below ignore case.
Option Compare Text
Imports Foxtable
Imports Foxtable.GlobalProperties

Partial Public Module UserCode

#Region "动态加载"
    Public Sub BeforeLoadInnerTable(ByVal e As BeforeLoadInnerTableEventArgs)
        If e.DataTableName = "动态加载" Then
            '过滤出所有自动编号列小于零的数据
            e.Filter = "[_Identify] < 0"
        End If
    End Sub
#End Region

#Region "工程"
    Public Sub AfterOpenProject()
        '打开导航窗口
        Forms("导航").Open(Int32.MaxValue, Int32.MaxValue)
        Tables("员工").Cols.Frozen = 0

        MainTable = Tables("订单")
        MessageBox.Show("提示:" & vbCrLf & vbCrLf & "1、请通过左侧窗口的任务栏， 选择要演示的功能。" & vbCrLf & "2、每个演示都会在底端打开一个窗口，介绍正在演示的功能。" & vbCrLf & "3、本文件专用于演示，所以默认不保存修改。", "功能演示", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub

    Public Sub MainTableChanging(ByVal e As MaintableChangingEventArgs)
        '如果新主表不是员工的话，不标记在编辑的单元格
        If e.NewTableName <> "员工" Then
            MarkModifedCell = False
        End If

        '如果老主表是统计表1的话，关闭返回窗口
        If e.OldTableName = "统计表1" Then
            Forms("返回").Close()
        End If
    End Sub

    Public Sub MainTableChanged()
        '如果改变后的主表不是 “级联列表” 的话，设置省列的下拉列表内容
        If MainTable.Name <> "级联列表" Then
            '设置“级联列表”表的省列 
            Tables("级联列表").Cols("省").ComboList = DataTables("行政区域").GetComboListString("省", "", "")
        End If
    End Sub

    '关闭工程时，默认不保存
    Public Sub BeforeCloseProject(ByVal e As BeforeCloseProjectEventArgs)
        e.SkipSave = True
    End Sub
#End Region
End Module
