' Stand-in for ADODB (ActiveX Data Objects, a COM library not to be had here): the members that the
' data control uses, working on an SQLite database file in place of the Jet .mdb.

Namespace ADODB

    Public Class Connection
    End Class

    Public Class [Error]
    End Class

    ''' <summary>A static, client-side recordset: the rows of one statement, read at Open.</summary>
    Public Class Recordset
        Public Event MoveComplete(ByVal adReason As EventReasonEnum, ByVal pError As [Error], ByRef adStatus As EventStatusEnum, ByVal pRecordset As Recordset)
        Friend names As New List(Of String)
        Friend types As New List(Of String)
        Private rows As New List(Of Object())
        Private pos As Integer = -1
        ' the record being added (pos past the last) or changed, from its first change until Update
        Private edit As Object()
        ' the position before AddNew, for CancelUpdate
        Private before As Integer
        Private db As String
        Private table As String
        Private owner As Microsoft.VisualBasic.Compatibility.VB6.ADODC

        Friend Sub Open(ByVal sql As String, ByVal file As String, ByVal owner As Microsoft.VisualBasic.Compatibility.VB6.ADODC)
            Me.owner = owner
            ' Mode=ReadWrite: a missing file is an error, as with Jet
            db = "Data Source=" & file & ";Mode=ReadWrite"
            table = Regex.Match(sql, "from\s+(\S+)", RegexOptions.IgnoreCase).Groups(1).Value
            names.Clear()
            types.Clear()
            rows.Clear()
            edit = Nothing
            Using c As New SqliteConnection(db), cmd As New SqliteCommand(sql, c)
                c.Open()
                Using r As SqliteDataReader = cmd.ExecuteReader()
                    For i As Integer = 0 To r.FieldCount - 1
                        names.Add(r.GetName(i))
                        types.Add(r.GetDataTypeName(i))
                    Next
                    While r.Read()
                        Dim v(r.FieldCount - 1) As Object
                        r.GetValues(v)
                        rows.Add(v)
                    End While
                End Using
            End Using
            pos = If(rows.Count > 0, 0, -1)
        End Sub

        Public ReadOnly Property RecordCount() As Integer
            Get
                Return rows.Count
            End Get
        End Property

        ''' <summary>1-based; 0 when there is no record.</summary>
        Public Property AbsolutePosition() As Integer
            Get
                Return pos + 1
            End Get
            Set(ByVal Value As Integer)
                MoveTo(Value - 1)
            End Set
        End Property

        Public Sub MoveFirst()
            MoveTo(0)
        End Sub
        Public Sub MoveLast()
            MoveTo(rows.Count - 1)
        End Sub
        Public Sub MoveNext()
            MoveTo(pos + 1)
        End Sub
        Public Sub MovePrevious()
            MoveTo(pos - 1)
        End Sub

        Private Sub MoveTo(ByVal i As Integer)
            If i < 0 Or i >= rows.Count Then Throw New InvalidOperationException("BOF or EOF is True, or the current record has been deleted.")
            pos = i
            edit = Nothing
            RaiseEvent MoveComplete(EventReasonEnum.adRsnMove, Nothing, EventStatusEnum.adStatusOK, Me)
        End Sub

        Public ReadOnly Property Fields(ByVal index As Object) As Field
            Get
                Return New Field(Me, If(TypeOf index Is String, names.IndexOf(index), CInt(index)))
            End Get
        End Property

        Friend Property Value(ByVal i As Integer) As Object
            Get
                If edit Is Nothing AndAlso rows(pos) Is Nothing Then Throw New InvalidOperationException("Row handle referred to a deleted row or a row marked for deletion.")
                Return If(edit, rows(pos))(i)
            End Get
            Set(ByVal v As Object)
                If edit Is Nothing Then edit = CType(rows(pos).Clone(), Object())
                edit(i) = v
            End Set
        End Property

        Public Sub AddNew()
            edit = New Object(names.Count - 1) {}
            before = pos
            pos = rows.Count
        End Sub

        ''' <summary>Drops the changes of the current record, or the record being added and goes back to the one before.</summary>
        Public Sub CancelUpdate()
            If pos = rows.Count Then pos = before
            edit = Nothing
        End Sub

        ''' <summary>Writes the new or changed record back to the table, every value as a parameter.</summary>
        Public Sub Update()
            If edit Is Nothing Then Return
            Dim adding As Boolean = pos = rows.Count
            Dim reason As EventReasonEnum = If(adding, EventReasonEnum.adRsnAddNew, EventReasonEnum.adRsnUpdate)
            owner?.Changing(reason)
            If adding Then
                Exec("INSERT INTO " & table & " (" & String.Join(",", names.Select(Function(n) "[" & n & "]")) & ") VALUES (" & String.Join(",", names.Select(Function(n, i) "@p" & i)) & ")", edit)
                rows.Add(edit)
            Else
                Exec("UPDATE " & table & " SET " & String.Join(",", names.Select(Function(n, i) "[" & n & "]=@p" & i)) & Where(names.Count), edit.Concat(rows(pos)).ToArray())
                rows(pos) = edit
            End If
            edit = Nothing
            owner?.Changed(reason)
        End Sub

        ''' <summary>Deletes the current record from the table; from then on it can no longer be read.</summary>
        Public Sub Delete()
            owner?.Changing(EventReasonEnum.adRsnDelete)
            Exec("DELETE FROM " & table & Where(0), rows(pos))
            rows(pos) = Nothing
            owner?.Changed(EventReasonEnum.adRsnDelete)
            rows.RemoveAt(pos)
            pos = Math.Min(pos, rows.Count - 1)
        End Sub

        ' the record as it was read: each column IS its old value (IS also matches NULL)
        Private Function Where(ByVal first As Integer) As String
            Return " WHERE " & String.Join(" AND ", names.Select(Function(n, i) "[" & n & "] IS @p" & (first + i)))
        End Function

        Private Sub Exec(ByVal sql As String, ByVal values As Object())
            Using c As New SqliteConnection(db), cmd As New SqliteCommand(sql, c)
                c.Open()
                For i As Integer = 0 To values.Length - 1
                    cmd.Parameters.AddWithValue("@p" & i, If(values(i), DBNull.Value))
                Next
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Public Class Field
        Private ReadOnly rs As Recordset
        Private ReadOnly i As Integer

        Friend Sub New(ByVal rs As Recordset, ByVal i As Integer)
            Me.rs = rs
            Me.i = i
        End Sub

        Public ReadOnly Property Name() As String
            Get
                Return rs.names(i)
            End Get
        End Property

        ''' <summary>ADO's type for the column's declared type.</summary>
        Public ReadOnly Property Type() As DataTypeEnum
            Get
                Dim t As String = rs.types(i).ToUpper()
                If t.Contains("INT") Then Return DataTypeEnum.adInteger
                If t.Contains("REAL") Or t.Contains("FLOA") Or t.Contains("DOUB") Then Return DataTypeEnum.adDouble
                If t.Contains("DEC") Or t.Contains("NUM") Then Return DataTypeEnum.adDecimal
                If t.Contains("DATE") Or t.Contains("TIME") Then Return DataTypeEnum.adDate
                Return DataTypeEnum.adVarWChar
            End Get
        End Property

        Public Property Value() As Object
            Get
                Return rs.Value(i)
            End Get
            Set(ByVal v As Object)
                rs.Value(i) = v
            End Set
        End Property
    End Class

    ' ADO's own numbers
    Public Enum DataTypeEnum
        adInteger = 3
        adSingle = 4
        adDouble = 5
        adDate = 7
        adBSTR = 8
        adDecimal = 14
        adDBTime = 134
        adVarWChar = 202
        adLongVarWChar = 203
    End Enum

    Public Enum EventReasonEnum
        adRsnAddNew = 1
        adRsnDelete = 2
        adRsnUpdate = 3
        adRsnMove = 10
    End Enum

    Public Enum EventStatusEnum
        adStatusOK = 1
    End Enum

    Public Enum CommandTypeEnum
        adCmdText = 1
        adCmdUnknown = 8
    End Enum

    Public Enum CursorLocationEnum
        adUseClient = 3
    End Enum

    Public Enum CursorTypeEnum
        adOpenStatic = 3
    End Enum

    Public Enum LockTypeEnum
        adLockOptimistic = 3
    End Enum

    Public Enum ConnectModeEnum
        adModeUnknown = 0
    End Enum
End Namespace
