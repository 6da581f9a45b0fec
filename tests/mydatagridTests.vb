' Windows Forms under Mono is not safe across threads: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class mydatagridTests
    ' ProcessCmdKey is what the message loop calls with the key and its modifiers; a test cannot
    ' hold Ctrl down, so it is called as the loop would call it.
    Private Function 按键(ByVal grid As mydatagrid.mydatagrid, ByVal msg As Integer, ByVal key As Keys) As Boolean
        Return GetType(mydatagrid.mydatagrid).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(grid, New Object() {Message.Create(IntPtr.Zero, msg, IntPtr.Zero, IntPtr.Zero), key})
    End Function

    ' A grid whose e_ events each add their name to 引发.
    Private Function 表格(ByVal 引发 As List(Of String)) As mydatagrid.mydatagrid
        Dim grid As New mydatagrid.mydatagrid
        For Each ev As Reflection.EventInfo In grid.GetType().GetEvents()
            Dim 名 As String = ev.Name
            If 名.StartsWith("e_") Then ev.AddEventHandler(grid, [Delegate].CreateDelegate(ev.EventHandlerType, New Action(Sub() 引发.Add(名)), "Invoke"))
        Next
        Return grid
    End Function

    <Fact>
    Public Sub 每个列出的键引发自己的事件并被处理()
        Dim raised As New List(Of String)
        Dim grid As mydatagrid.mydatagrid = 表格(raised)
        Dim 键() As Keys = {Keys.Insert, Keys.Delete, Keys.Enter, Keys.Control Or Keys.W, Keys.Control Or Keys.F, Keys.Cancel,
            Keys.Escape, Keys.Control Or Keys.P, Keys.F1, Keys.F2, Keys.F3, Keys.F4, Keys.F5, Keys.F6, Keys.F7, Keys.F8, Keys.F9,
            Keys.F10, Keys.F11, Keys.F12, Keys.PageDown, Keys.PageUp}
        Dim names() As String = {"e_Ins", "e_Del", "e_enter", "e_save", "e_Find", "e_cancel", "e_Ecs", "e_print", "e_F1", "e_F2", "e_F3",
            "e_F4", "e_F5", "e_F6", "e_F7", "e_F8", "e_F9", "e_F10", "e_F11", "e_F12", "e_PageDown", "e_PageUp"}
        For i As Integer = 0 To 键.Length - 1
            raised.Clear()
            Assert.True(按键(grid, 256, 键(i)), 键(i).ToString) ' WM_KEYDOWN
            Assert.Equal({names(i)}, raised)
        Next
        ' WM_SYSKEYDOWN, sent for F10 and Alt combinations, is handled the same way.
        For Each k As Keys In {Keys.F10, Keys.F1, Keys.Control Or Keys.W, Keys.Enter}
            Assert.True(按键(grid, 260, k))
        Next
        Assert.Equal({"e_F10", "e_F1", "e_save", "e_enter"}, raised.Skip(1))
    End Sub

    <Fact>
    Public Sub 未列出的键和其他消息什么也不引发()
        Dim raised As New List(Of String)
        Dim grid As mydatagrid.mydatagrid = 表格(raised)
        For Each k As Keys In {Keys.Shift Or Keys.F1, Keys.A, Keys.Control Or Keys.Shift Or Keys.W, Keys.Alt Or Keys.Insert}
            Assert.False(按键(grid, 256, k), k.ToString)
        Next
        Assert.False(按键(grid, 257, Keys.F1)) ' WM_KEYUP
        Assert.Empty(raised)
        ' An unlisted key goes on to the hosting form: its menu shortcut works while the grid has focus.
        Dim 菜单项 As New MenuItem("打开") With {.Shortcut = Shortcut.CtrlO}
        Dim 点击 As Integer = 0
        AddHandler 菜单项.Click, Sub(s, e) 点击 += 1
        Dim f As New Form With {.Menu = New MainMenu(New MenuItem() {菜单项})}
        f.Controls.Add(grid)
        Assert.True(按键(grid, 256, Keys.Control Or Keys.O))
        Assert.Equal(1, 点击)
        Assert.Empty(raised)
        f.Dispose()
    End Sub
End Class
