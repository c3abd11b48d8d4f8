' Moving the current row shows that row's 照片 image and 备注 text in the 下拉窗口 window, and
' double-clicking the list copies the current row's 姓名 into the window's drop-down box and closes
' it.
Option Compare Text

Imports Foxtable

Partial Public Module UserCode

	'下面是当前行位置改变时发生的事件


	Sub PositionChanged(ByVal e As Foxtable.TableEventArgs)
		'当表格的当前行发生改变时发生
		'e.Table是发生事件的表格,e.TableView是表格视图
		Dim p As WinForm.PictureBox
		Dim r As Row = e.Table.Current
		' With no current row, the controls keep their previous contents.
		If r Is Nothing Then Return

		'获取窗口上的两个控件
		p = CType(GlobalProperties.Forms("下拉窗口").Controls("PictureBox1"), WinForm.PictureBox)
		Dim tx As WinForm.TextBox = CType(GlobalProperties.Forms("下拉窗口").Controls("TextBox1"), WinForm.TextBox)

		'对控件赋值
		p.Image = GlobalProperties.GetImage(CStr(r("照片")))
		tx.Value = r("备注")

	End Sub

	'下面是双击列表时发生的事件

	Sub DoubleClick(ByVal e As Foxtable.RowColEventArgs)

		'e.Table是发生事件的表格

		Dim r As Row = GlobalProperties.Tables("下拉窗口_Table1").Current
		Dim d As WinForm.DropDownBox = GlobalProperties.Forms("下拉窗口").DropDownBox

		If Not r Is Nothing Then '如果有记录,取得记录上的数据
			d.Value = r("姓名")
		End If
		' The drop-down closes even without a current row, leaving its value unchanged.
		d.CloseDropdown()

		d = Nothing
	End Sub

End Module
