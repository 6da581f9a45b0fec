' Windows Forms under Mono is not safe across threads: the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class mydatagridTests
    ' ProcessCmdKey is what the message loop calls with the key and its modifiers; a test cannot
    ' hold Ctrl down, so it is called as the loop would call it.
    Private Function 按键(ByVal grid As mydatagrid.mydatagrid, ByVal msg As Integer, ByVal key As Keys) As Boolean
        Return GetType(mydatagrid.mydatagrid).GetMethod("ProcessCmdKey", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance) _
            .Invoke(grid, New Object() {Message.Create(IntPtr.Zero, msg, IntPtr.Zero, IntPtr.Zero), key})
    End Function

    <Fact>
    Public Sub 每个列出的键引发自己的事件并被处理()
        Dim grid As New mydatagrid.mydatagrid
        Dim raised As New List(Of String)
        AddHandler grid.e_Ins, Sub() raised.Add("Ins")
        AddHandler grid.e_Del, Sub() raised.Add("Del")
        AddHandler grid.e_enter, Sub() raised.Add("enter")
        AddHandler grid.e_save, Sub() raised.Add("save")
        AddHandler grid.e_Find, Sub() raised.Add("Find")
        AddHandler grid.e_cancel, Sub() raised.Add("cancel")
        AddHandler grid.e_Ecs, Sub() raised.Add("Ecs")
        AddHandler grid.e_print, Sub() raised.Add("print")
        AddHandler grid.e_F1, Sub() raised.Add("F1")
        AddHandler grid.e_F2, Sub() raised.Add("F2")
        AddHandler grid.e_F3, Sub() raised.Add("F3")
        AddHandler grid.e_F4, Sub() raised.Add("F4")
        AddHandler grid.e_F5, Sub() raised.Add("F5")
        AddHandler grid.e_F6, Sub() raised.Add("F6")
        AddHandler grid.e_F7, Sub() raised.Add("F7")
        AddHandler grid.e_F8, Sub() raised.Add("F8")
        AddHandler grid.e_F9, Sub() raised.Add("F9")
        AddHandler grid.e_F10, Sub() raised.Add("F10")
        AddHandler grid.e_F11, Sub() raised.Add("F11")
        AddHandler grid.e_F12, Sub() raised.Add("F12")
        AddHandler grid.e_PageDown, Sub() raised.Add("PageDown")
        AddHandler grid.e_PageUp, Sub() raised.Add("PageUp")
        Dim 键() As Keys = {Keys.Insert, Keys.Delete, Keys.Enter, Keys.Control Or Keys.W, Keys.Control Or Keys.F, Keys.Cancel,
            Keys.Escape, Keys.Control Or Keys.P, Keys.F1, Keys.F2, Keys.F3, Keys.F4, Keys.F5, Keys.F6, Keys.F7, Keys.F8, Keys.F9,
            Keys.F10, Keys.F11, Keys.F12, Keys.PageDown, Keys.PageUp}
        Dim names() As String = {"Ins", "Del", "enter", "save", "Find", "cancel", "Ecs", "print", "F1", "F2", "F3", "F4", "F5",
            "F6", "F7", "F8", "F9", "F10", "F11", "F12", "PageDown", "PageUp"}
        For i As Integer = 0 To 键.Length - 1
            raised.Clear()
            Assert.True(按键(grid, 256, 键(i)), 键(i).ToString) ' WM_KEYDOWN
            Assert.Equal({names(i)}, raised)
        Next
        ' WM_SYSKEYDOWN, sent for F10 and Alt combinations, is handled the same way.
        For Each k As Keys In {Keys.F10, Keys.F1, Keys.Control Or Keys.W, Keys.Enter}
            Assert.True(按键(grid, 260, k))
        Next
        Assert.Equal({"F10", "F1", "save", "enter"}, raised.Skip(1))
    End Sub

    <Fact>
    Public Sub 未列出的键和其他消息什么也不引发()
        Dim grid As New mydatagrid.mydatagrid
        Dim raised As Integer = 0
        AddHandler grid.e_F1, Sub() raised += 1
        AddHandler grid.e_Ins, Sub() raised += 1
        AddHandler grid.e_save, Sub() raised += 1
        For Each k As Keys In {Keys.Shift Or Keys.F1, Keys.A, Keys.Control Or Keys.Shift Or Keys.W, Keys.Alt Or Keys.Insert}
            Assert.False(按键(grid, 256, k), k.ToString)
        Next
        Assert.False(按键(grid, 257, Keys.F1)) ' WM_KEYUP
        Assert.Equal(0, raised)
    End Sub
End Class
