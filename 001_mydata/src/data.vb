Imports ADODB
Imports System.IO

Partial Public Class data

    Public Sub New()
        MyBase.New()

        'Windows 窗体设计器所必需的
        InitializeComponent()

        ' The four navigation buttons are wired here with AddHandler rather than Handles, so each
        ' click reaches the matching Button*_Click below.
        AddHandler Button1.Click, AddressOf Button1_Click
        AddHandler Button2.Click, AddressOf Button2_Click
        AddHandler Button3.Click, AddressOf Button3_Click
        AddHandler Button4.Click, AddressOf Button4_Click
    End Sub

    ''' <summary>
    ''' Raised from the MoveComplete handler after each completed move of recordset, so a host form
    ''' can refresh its own display of the current record.
    ''' </summary>
    Public Event re_change()
    Private conn As New ADODB.Connection
    Private sql As String = ""
    Private connstr As String
    Private 操作者 As String = ""
    Private 主健名 As String = ""
    Private m_RecordSource As String = ""
    Private m_DatabaseName As String = ""
    ''' <summary>
    ''' DatabaseName is appended straight after "Data Source=", and rs_open adds the closing
    ''' semicolon. For example, "a.mdb" gives "...Data Source=a.mdb;". DataSource_Provider exposes
    ''' this prefix read-only.
    ''' </summary>
    Private m_DataSource_Type As String = "Provider=Microsoft.Jet.OLEDB.4.0;Persist Security Info=False;User ID=Admin;Data Source="
    ''' <summary>
    ''' Declared WithEvents so recordset_MoveComplete fires. rs_open and FindFirst reassign it to
    ''' Adodc1.Recordset, and the handler follows the new object.
    ''' </summary>
    Public WithEvents recordset As New ADODB.Recordset
    '
    Public Property text() As String
        Get
            ' Button5 doubles as the status caption. rs_open and every move overwrite it with
            ' position text, so a value set here lasts only until the next open or move.
            Return Me.Button5.Text
        End Get
        Set(ByVal Value As String)
            Button5.Text = Value
        End Set
    End Property
    '
    Public Property 操作者姓名() As String
        Get
            Return Me.操作者
        End Get
        Set(ByVal Value As String)
            操作者 = Value
        End Set
    End Property
    '
    Public Property 设置主键() As String
        Get
            Return 主健名
        End Get
        Set(ByVal Value As String)
            主健名 = Value
        End Set
    End Property
    '
    Public Property TextBackcolor() As System.Drawing.Color
        Get
            Return Me.Button5.BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            Me.Button5.BackColor = Value
        End Set
    End Property
    '
    Public Property RecordSource() As String
        Get
            Return Me.m_RecordSource
        End Get
        Set(ByVal Value As String)
            Me.m_RecordSource = Value
            ' Assigning RecordSource opens the data at once only when DatabaseName contains ".mdb"
            ' after its first character and the source is non-empty. "a.mdb" gives InStr 2 and
            ' opens; ".mdb" gives 1 and does not. Set DatabaseName first, or call rs_open or
            ' Refresh afterwards.
            If InStr(Me.m_DatabaseName, ".mdb") > 1 And Me.m_RecordSource.Length >= 1 Then
                rs_open()
            End If
        End Set
    End Property
    '
    Public Property DatabaseName() As String
        Get
            Return Me.m_DatabaseName
        End Get
        Set(ByVal Value As String)
            ' Assigning the database name does not reopen anything; it takes effect on the next
            ' rs_open.
            Me.m_DatabaseName = Value
        End Set
    End Property
    '
    Public ReadOnly Property DataSource_Provider() As String
        Get
            Return Me.m_DataSource_Type
        End Get
    End Property

    Private Sub data_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Public Sub rs_open()
        Dim ab, da, de, er As Integer
        Dim i As Integer
        connstr = Me.m_DataSource_Type & Me.m_DatabaseName & ";"

        ''''''''''查询语句''''''''''''''''''''''''''''''''''
        ab = InStr(1, Me.m_RecordSource, "select", CompareMethod.Text)
        ' The first two searches ignore case and the last two match uppercase only. Each InStr
        ' returns 0 when the word is absent, so their sum is 0 only when none of them occurs
        ' anywhere in RecordSource.
        da = InStr(1, Me.m_RecordSource, "delete", CompareMethod.Text)
        de = InStr(Me.m_RecordSource, "SELECT")
        er = InStr(Me.m_RecordSource, "DELETE")
        i = ab + da + de + er
        '
        If i < 1 Then
            ' A bare table name such as "客户" becomes "select * from 客户". Anything containing
            ' select or delete is passed through verbatim.
            sql = "select * from " & Me.m_RecordSource
        Else
            sql = Me.m_RecordSource
        End If
        '
        Me.Adodc1.ConnectionString = connstr
        Me.Adodc1.CommandType = ADODB.CommandTypeEnum.adCmdText
        Me.Adodc1.RecordSource = sql
        ' Refreshing Adodc1 runs the query. Taking its Recordset afterwards makes navigation, the
        ' caption and the MoveComplete handler all work on the new result.
        Me.Adodc1.Refresh()
        recordset = Me.Adodc1.Recordset
        Me.Button5.Text = "当前记录：" & recordset.AbsolutePosition.ToString & "/总记录：" & recordset.RecordCount.ToString
    End Sub
    ''' <summary>
    ''' Lays out a strip 25 pixels per button, all at full height: Button4 (first) at 0, Button3
    ''' (previous) at 25, Button5 from 50 to Width-50, Button1 (next) at Width-50 and Button2 (last)
    ''' at Width-25. With Width 300, Button5 is 200 wide, Button1 sits at 250 and Button2 at 275.
    ''' </summary>
    Private Sub 定位()
        Me.Button1.Height = Me.Height
        Me.Button1.Width = 25
        Me.Button1.Left = Me.Width - 50
        Me.Button1.Top = 0
        '
        Me.Button2.Height = Me.Height
        Me.Button2.Width = 25
        Me.Button2.Left = Me.Width - 25
        Me.Button2.Top = 0
        '
        Me.Button3.Height = Me.Height
        Me.Button3.Width = 25
        Me.Button3.Left = 25
        Me.Button3.Top = 0
        '
        Me.Button4.Height = Me.Height
        Me.Button4.Width = 25
        Me.Button4.Left = 0
        Me.Button4.Top = 0
        '
        Me.Button5.Top = 0
        Me.Button5.Left = 50
        Me.Button5.Height = Me.Height
        Me.Button5.Width = Me.Width - 100
    End Sub
    ''' <summary>
    ''' Re-running the layout on every resize keeps the buttons pinned to both edges.
    ''' </summary>
    Private Sub data_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        '调整大小时发生
        定位()
    End Sub

    ''' <summary>
    ''' Refresh here re-runs the query from the current RecordSource instead of only repainting,
    ''' which also discards any filter applied by FindFirst.
    ''' </summary>
    Public Overrides Sub Refresh()
        rs_open()
    End Sub
    ''
    Public Sub FindFirst(ByVal xx As String)
        ' Builds its own SELECT over RecordSource, so xx must be a bare WHERE condition such as
        ' "编号=5" and RecordSource must be a table name. It reuses the connection string already
        ' set on Adodc1, so rs_open has to have run first.
        sql = "select * from  " & Me.m_RecordSource & "  where " & xx
        Me.Adodc1.RecordSource = sql
        Me.Adodc1.Refresh()
        ''''''在不存在时容易死机
        If Me.Adodc1.Recordset.RecordCount >= 1 Then
            ' MoveFirst runs only when the filter matched at least one record; an empty result is
            ' left unmoved.
            Me.Adodc1.Recordset.MoveFirst()
        End If
        ''
        Me.recordset = Me.Adodc1.Recordset
    End Sub
    ''用于同步从数据库记录移动时的状态反映
    Private Sub recordset_MoveComplete(ByVal adReason As ADODB.EventReasonEnum, ByVal pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles recordset.MoveComplete
        ' Every move, including those from the navigation buttons, updates the "current/total"
        ' caption before notifying listeners.
        Me.Button5.Text = "当前记录：" & recordset.AbsolutePosition.ToString & "/总记录：" & recordset.RecordCount.ToString
        '
        RaiseEvent re_change()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Clicking the status caption only moves focus to the control itself.
        Me.Focus()
    End Sub
    ''导航按钮：移过首条或末条时停在首条或末条（BOFAction、EOFAction）；无记录时不动
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '下一条
        If recordset.AbsolutePosition < recordset.RecordCount Then recordset.MoveNext()
    End Sub

    ''' <summary>
    ''' Button1 moves next only while AbsolutePosition is below RecordCount, so at 5/5 it does
    ''' nothing. Button2 and Button4 require at least one record.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '末条
        If recordset.RecordCount >= 1 Then recordset.MoveLast()
    End Sub

    ''' <summary>
    ''' Stops at position 1 rather than stepping onto BOF.
    ''' </summary>
    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '上一条
        If recordset.AbsolutePosition > 1 Then recordset.MovePrevious()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        '首条
        If recordset.RecordCount >= 1 Then recordset.MoveFirst()
    End Sub
#Region "日记操作"
    ''' <summary>
    ''' Opens the file in append mode, so the log grows across sessions and is created on first
    ''' write. A name without a backslash is resolved against the startup folder; the callers below
    ''' already pass a full path.
    ''' </summary>
    Private Sub 保存文件(ByVal 文件名 As String, ByVal 内容 As String)
        Try
            If InStr(文件名, "\") < 1 Then
                文件名 = Application.StartupPath & "\" & 文件名
            End If
            Dim xy As New StreamWriter(文件名, True)
            xy.Write(内容)
            xy.Flush()
            xy.Close()
        Catch ex As Exception
            Throw ex
        End Try
    End Sub
    '
    Private Sub Adodc1_RecordChangeComplete(ByVal adReason As ADODB.EventReasonEnum, ByVal cRecords As Integer, ByVal pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles Adodc1.RecordChangeComplete
        Dim dd As String
        ' Logging happens only when both the operator name and the key field name are set;
        ' otherwise changes go unrecorded. Each line is operator, then Now, action text and
        ' key=value, with no separator between operator and time.
        If Me.操作者.Length >= 1 And Me.主健名.Length >= 1 Then
            Select Case adReason
                '
                Case ADODB.EventReasonEnum.adRsnAddNew
                    dd = Me.操作者 & Now.ToString & "新增记录：" & Me.主健名 & "=" & pRecordset.Fields(主健名).Value & vbCrLf
                    保存文件(Application.StartupPath & "\" & "日记.txt", dd)
                    '
                Case ADODB.EventReasonEnum.adRsnDelete
                    ' Uses the key saved by Adodc1_WillChangeRecord, since the deleted row's
                    ' fields can no longer be read.
                    dd = Me.操作者 & Now.ToString & "删除记录：" & Me.主健名 & "=" & 删除键值 & vbCrLf
                    保存文件(Application.StartupPath & "\" & "日记.txt", dd)
                    ' After logging a delete, execution pauses only when a debugger is attached.
                    If Debugger.IsAttached Then Debugger.Break()
                    '
                Case ADODB.EventReasonEnum.adRsnUpdate
                    dd = Me.操作者 & Now.ToString & "修改记录：" & Me.主健名 & "=" & pRecordset.Fields(主健名).Value & vbCrLf
                    保存文件(Application.StartupPath & "\" & "日记.txt", dd)
                    '
            End Select
        End If
    End Sub
    '删除之后记录不能再读，删除之前记下主键值
    Private 删除键值 As Object
    Private Sub Adodc1_WillChangeRecord(ByVal adReason As ADODB.EventReasonEnum, ByVal cRecords As Integer, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset) Handles Adodc1.WillChangeRecord
        ' Captures the key just before a delete. The value persists until the next delete
        ' overwrites it.
        If adReason = ADODB.EventReasonEnum.adRsnDelete And Me.主健名.Length >= 1 Then 删除键值 = pRecordset.Fields(主健名).Value
    End Sub
#End Region
#Region "数据操作"
    ''发生在递归、索引、定位、遍历模式下不能用
    Private Function re_add(ByVal text() As Object) As String
        ' Returns the success text unless an exception replaces it with its message. Values map to
        ' fields by position, so the array order must match the field order. Any field whose type
        ' is absent from the checks below is left unassigned.
        re_add = "增加记录成功！"
        Dim i As Integer
        Try
            recordset.AddNew()
            '在AddNew与Update之间尽量不要出现UI操作；常结合事务处理
            For i = 0 To text.GetUpperBound(0)
                ' Each type check is independent; a field matches at most one of them, and a
                ' failed conversion throws into the Catch.
                If recordset.Fields(i).Type = ADODB.DataTypeEnum.adDate Or recordset.Fields(i).Type = ADODB.DataTypeEnum.adDBTime Then
                    recordset.Fields(i).Value = CDate(text(i))
                End If
                If recordset.Fields(i).Type = ADODB.DataTypeEnum.adBSTR Or recordset.Fields(i).Type = ADODB.DataTypeEnum.adVarWChar Then
                    recordset.Fields(i).Value = CStr(text(i))
                End If
                If recordset.Fields(i).Type = ADODB.DataTypeEnum.adDecimal Then
                    recordset.Fields(i).Value = CDec(text(i))
                End If
                If recordset.Fields(i).Type = ADODB.DataTypeEnum.adDouble Then
                    recordset.Fields(i).Value = CDbl(text(i))
                End If
                If recordset.Fields(i).Type = ADODB.DataTypeEnum.adInteger Then
                    recordset.Fields(i).Value = CInt(text(i))
                End If
                If recordset.Fields(i).Type = ADODB.DataTypeEnum.adSingle Then
                    recordset.Fields(i).Value = CSng(text(i))
                End If
                If recordset.Fields(i).Type = ADODB.DataTypeEnum.adLongVarWChar Then
                    recordset.Fields(i).Value = CStr(text(i))
                End If
            Next
            recordset.Update()
        Catch ex As Exception
            ' CancelUpdate discards the half-built AddNew row so the recordset is not left in edit
            ' mode.
            recordset.CancelUpdate()
            re_add = ex.ToString
        End Try
    End Function
    '
    Private Function re_edit(ByVal text() As Object) As String
        ' Edits the current record in place, again mapping values by position. Conversion is
        ' chosen by field name: "入库日期" contains 日期 and gets CDate, "单价" gets CDbl, and any other
        ' name gets the raw value.
        re_edit = "记录修改成功！"
        Dim i As Integer
        Try
            For i = 0 To text.GetUpperBound(0)
                If InStr(recordset.Fields(i).Name, "日期") >= 1 Or InStr(recordset.Fields(i).Name, "时间") >= 1 Then
                    recordset.Fields(i).Value = CDate(text(i))
                ElseIf InStr(recordset.Fields(i).Name, "单价") >= 1 Or InStr(recordset.Fields(i).Name, "重量") >= 1 Or InStr(recordset.Fields(i).Name, "数量") >= 1 Or InStr(recordset.Fields(i).Name, "个数") >= 1 Then
                    recordset.Fields(i).Value = CDbl(text(i))
                Else
                    recordset.Fields(i).Value = text(i)
                End If
            Next
            recordset.Update()
        Catch ex As Exception
            recordset.CancelUpdate()
            re_edit = ex.ToString
        End Try
    End Function
    '
    Private Function re_del(ByVal 索引行 As Integer) As String
        ' 索引行 is a 1-based position, as AbsolutePosition expects; the success message is built
        ' before the attempt.
        re_del = "第" & 索引行 & "删除成功!"
        '
        ''注意这里的修改的连锁效应
        Try
            recordset.AbsolutePosition = 索引行
            recordset.Delete()
            ' Re-queries through Adodc1 so the deleted row drops out of the data.
            Adodc1.Refresh()
        Catch ex As Exception
            re_del = ex.ToString
        End Try
    End Function
#End Region
End Class
