Imports Microsoft.Data.Sqlite

''' <summary>
''' xUnit makes a new instance for each test, so every test gets its own database file from the
''' constructor and loses it in Dispose.
''' </summary>
Public Class mydataTests
    Implements IDisposable

    ' An SQLite file named .mdb, as the ADODB stand-in reads, with three records.
    Private ReadOnly 库 As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".mdb")
    ''' <summary>
    ''' The log file is looked for beside the executable; the constructor deletes it so each test
    ''' starts without one.
    ''' </summary>
    Private ReadOnly 日记 As String = Path.Combine(Application.StartupPath, "日记.txt")
    Private f As Form

    Public Sub New()
        Using c As New SqliteConnection("Data Source=" & 库)
            c.Open()
            Dim cmd As New SqliteCommand("create table 货物 (编号 integer primary key, 名称 text, 单价 real)", c)
            cmd.ExecuteNonQuery()
            cmd.CommandText = "insert into 货物 values (@id, @name, @price)"
            For Each r As Object() In {New Object() {1, "苹果", 2.5}, New Object() {2, "梨", 3.0}, New Object() {3, "桃", 4.0}}
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@id", r(0))
                cmd.Parameters.AddWithValue("@name", r(1))
                cmd.Parameters.AddWithValue("@price", r(2))
                cmd.ExecuteNonQuery()
            Next
        End Using
        ' File.Delete does nothing when the file is missing, so this also runs before any log
        ' exists.
        File.Delete(日记)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        If f IsNot Nothing Then f.Close()
        ' Pooled connections can keep the file open; clearing the pools first lets it be deleted.
        SqliteConnection.ClearAllPools()
        File.Delete(库)
    End Sub

    Private Function 打开(ByVal 来源 As String) As mydata.data
        Dim d As New mydata.data With {.DatabaseName = 库, .RecordSource = 来源}
        f = 窗体(d)
        Return d
    End Function

    Private Sub 按(ByVal d As mydata.data, ByVal 按钮 As String)
        CType(d.Controls(按钮), Button).PerformClick()
    End Sub

    ' re_add and re_edit take one value per field, in the fields' order.
    Private Function 调用(ByVal d As mydata.data, ByVal 方法 As String, ByVal ParamArray 值() As Object) As String
        ' The methods are not public, so reflection finds them; the whole value array is passed as
        ' their single argument.
        Return GetType(mydata.data).GetMethod(方法, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(d, New Object() {值})
    End Function

    <Fact>
    Public Sub 打开表后四个按钮移动记录两端停住()
        Dim d As mydata.data = 打开("货物")
        Dim 变化 As Integer = 0
        AddHandler d.re_change, Sub() 变化 += 1
        Assert.Equal("当前记录：1/总记录：3", d.text)
        按(d, "Button1") ' next
        Assert.Equal("当前记录：2/总记录：3", d.text)
        Assert.Equal("梨", d.recordset.Fields("名称").Value)
        按(d, "Button2") ' last
        Assert.Equal("当前记录：3/总记录：3", d.text)
        按(d, "Button1") ' past the last: stays
        Assert.Equal("当前记录：3/总记录：3", d.text)
        按(d, "Button3") ' previous
        Assert.Equal("当前记录：2/总记录：3", d.text)
        按(d, "Button4") ' first
        按(d, "Button3") ' before the first: stays
        Assert.Equal("当前记录：1/总记录：3", d.text)
        ' One per move that changed the record: next, last, previous and first; the two clicks
        ' that stayed put do not count.
        Assert.Equal(4, 变化)
        ' The buttons keep their places when the control is resized.
        d.Width = 400
        ' At width 400 the right pair sits at 400 - 50 and 400 - 25, while the left pair stays at
        ' 25 and 0.
        Assert.Equal(New Integer() {350, 375, 25, 0}, {d.Controls("Button1").Left, d.Controls("Button2").Left, d.Controls("Button3").Left, d.Controls("Button4").Left})
    End Sub

    <Fact>
    Public Sub FindFirst定位到第一个匹配无匹配时为空()
        Dim d As mydata.data = 打开("货物")
        ' Only 梨 (3.0) and 桃 (4.0) match, so the recordset holds two records and 梨 comes first.
        d.FindFirst("单价 > 2.8")
        Assert.Equal(2, d.recordset.RecordCount)
        Assert.Equal("梨", d.recordset.Fields("名称").Value)
        Assert.Equal("当前记录：1/总记录：2", d.text)
        d.FindFirst("单价 > 100")
        Assert.Equal(0, d.recordset.RecordCount)
        ' With no record left, every button is pressed and none may raise an error.
        For Each b As String In {"Button1", "Button2", "Button3", "Button4"}
            按(d, b)
        Next
        d.Refresh()
        Assert.Equal("当前记录：1/总记录：3", d.text)
    End Sub

    <Fact>
    Public Sub 含select或delete的记录源照原样执行()
        ' 苹果 (2.5) and 梨 (3.0) match; the one column read is 名称.
        Dim d As mydata.data = 打开("select 名称 from 货物 where 单价 < 3.5")
        Assert.Equal("当前记录：1/总记录：2", d.text)
        Assert.Equal("名称", d.recordset.Fields(0).Name)
        d.RecordSource = "delete from 货物 where 编号 = 3"
        ' A statement that returns no rows leaves the recordset empty, and 桃 is gone from the
        ' table.
        Assert.Equal("当前记录：0/总记录：0", d.text)
        d.RecordSource = "货物"
        Assert.Equal("当前记录：1/总记录：2", d.text)
    End Sub

    <Fact>
    Public Sub 库名含mdb才打开缺失的库是错误()
        Dim d As New mydata.data With {.DatabaseName = Path.ChangeExtension(库, ".db"), .RecordSource = "货物"}
        Assert.Equal(0, d.recordset.RecordCount)
        d.DatabaseName = Path.ChangeExtension(库, ".missing.mdb")
        ' Mode=ReadWrite in the recordset's connection string makes a missing file an error, and
        ' the file is not created.
        Assert.ThrowsAny(Of Exception)(Sub() d.RecordSource = "货物")
        Assert.False(File.Exists(d.DatabaseName))
    End Sub

    <Fact>
    Public Sub 新增修改删除记录写入日记()
        Dim d As mydata.data = 打开("货物")
        ' No operator set: nothing is logged.
        d.recordset.Fields("单价").Value = 2.6
        d.recordset.Update()
        Assert.False(File.Exists(日记))
        d.操作者姓名 = "张三"
        ' No key name set: nothing is logged either, and the change is made.
        d.recordset.Fields("单价").Value = 2.6
        d.recordset.Update()
        Assert.False(File.Exists(日记))
        d.设置主键 = "编号"
        ' After AddNew and Update the added record stays current, so the next change goes to it.
        d.recordset.AddNew()
        d.recordset.Fields("编号").Value = 4
        d.recordset.Fields("名称").Value = "李"
        d.recordset.Fields("单价").Value = 5
        d.recordset.Update()
        d.recordset.Fields("单价").Value = 6
        d.recordset.Update()
        ' 苹果, now 2.6, and the added record match; the added one is last, holding 6 from its
        ' second Update.
        Dim 查 As mydata.data = 打开("select * from 货物 where 编号 >= 4 or 单价 = 2.6")
        Assert.Equal(2, 查.recordset.RecordCount)
        查.recordset.MoveLast()
        Assert.Equal(6.0, 查.recordset.Fields("单价").Value)
        d.recordset.Delete()
        Dim 行() As String = File.ReadAllLines(日记)
        ' Only the three changes made with both operator and key set are logged, each naming the
        ' key's value.
        Assert.Equal(3, 行.Length)
        Assert.All(行, Sub(l) Assert.StartsWith("张三", l))
        Assert.EndsWith("新增记录：编号=4", 行(0))
        Assert.EndsWith("修改记录：编号=4", 行(1))
        Assert.EndsWith("删除记录：编号=4", 行(2))
        d.Refresh()
        Assert.Equal("当前记录：1/总记录：3", d.text)
    End Sub

    <Fact>
    Public Sub re_add和re_edit写入每个字段出错时不留下改动()
        Dim d As mydata.data = 打开("货物")
        Assert.Equal("增加记录成功！", 调用(d, "re_add", 4, "李", 5.5))
        Assert.Equal("李", d.recordset.Fields("名称").Value)
        Assert.Equal("记录修改成功！", 调用(d, "re_edit", 4, "李子", "6.5"))
        ' A value that does not convert: an error is returned and nothing is left pending.
        Assert.NotEqual("增加记录成功！", 调用(d, "re_add", 5, "杏", "贵"))
        ' The test expects the failed add dropped and the position back on record 4, where it was
        ' before.
        Assert.Equal(4, d.recordset.AbsolutePosition)
        Assert.NotEqual("记录修改成功！", 调用(d, "re_edit", 4, "错", "贵"))
        ' Had the failed change stayed pending, this Update would write 错; the read-back expects
        ' 李子 instead.
        d.recordset.Update()
        Dim 查 As mydata.data = 打开("货物")
        Assert.Equal(4, 查.recordset.RecordCount)
        查.recordset.MoveLast()
        ' SQLite returns integers as Long and reals as Double, hence 4L and 6.5.
        Assert.Equal(New Object() {4L, "李子", 6.5}, {查.recordset.Fields(0).Value, 查.recordset.Fields(1).Value, 查.recordset.Fields(2).Value})
    End Sub
End Class
