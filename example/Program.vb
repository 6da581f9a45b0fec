' 示例：一个窗体上放三个控件，做宿主程序该做的事
Module Program

    Sub Main()
        ' A file left from an earlier run is reused as it is, so only the first run creates the
        ' table and its three records.
        Dim 库 As String = IO.Path.Combine(Application.StartupPath, "示例.mdb")
        If Not IO.File.Exists(库) Then 建示例库(库)

        Dim f As New Form With {.Text = "示例", .ClientSize = New Size(420, 360)}
        Dim 记录 As New mydata.data With {.Location = New Point(10, 10), .Size = New Size(400, 48)}
        记录.DatabaseName = 库
        记录.RecordSource = "货物"

        ' Mono's DataGrid fails on losing focus when it has no data source: it gets an empty table
        Dim 表格 As New mydatagrid.mydatagrid With {.Location = New Point(10, 70), .Size = New Size(400, 160), .DataSource = New Data.DataTable}
        For Each ev As Reflection.EventInfo In GetType(mydatagrid.mydatagrid).GetEvents()
            If ev.Name.StartsWith("e_") Then
                ' Declared inside the loop, so each handler keeps the name of its own event.
                Dim 名 As String = ev.Name
                Dim 打印 As Action = Sub() Console.WriteLine("mydatagrid: " & 名)
                ' CreateDelegate binds the Action's Invoke to the event's own handler type, which
                ' works only for events whose delegate takes no arguments and returns nothing.
                ev.AddEventHandler(表格, [Delegate].CreateDelegate(ev.EventHandlerType, 打印, "Invoke"))
            End If
        Next

        Dim 按钮 As New mybutton.mybutton With {.Text = "mybutton", .Font = New Font(FontFamily.GenericSansSerif, 12, FontStyle.Bold),
            .Location = New Point(130, 245), .Size = New Size(160, 100)}
        AddHandler 按钮.Click, Sub(s, e) Console.WriteLine("mybutton: Click")

        f.Controls.AddRange(New Control() {记录, 表格, 按钮})
        Application.Run(f)
    End Sub

    ' 示例库：SQLite 文件，一张表，三条记录
    Private Sub 建示例库(ByVal 库 As String)
        ' With no Mode in the connection string, SQLite creates the missing file here.
        Using c As New SqliteConnection("Data Source=" & 库)
            c.Open()
            Dim cmd As New SqliteCommand("create table 货物 (编号 integer primary key, 名称 text, 单价 real)", c)
            cmd.ExecuteNonQuery()
            ' 编号 is left out, so SQLite numbers the rows itself: 1, 2 and 3 in the empty table.
            cmd.CommandText = "insert into 货物 (名称, 单价) values (@名称, @单价)"
            For Each r As Object() In {New Object() {"苹果", 2.5}, New Object() {"梨", 3.0}, New Object() {"桃", 4.0}}
                ' The command is reused for each row, so its parameters are cleared before being
                ' added again.
                cmd.Parameters.Clear()
                cmd.Parameters.AddWithValue("@名称", r(0))
                cmd.Parameters.AddWithValue("@单价", r(1))
                cmd.ExecuteNonQuery()
            Next
        End Using
    End Sub
End Module
