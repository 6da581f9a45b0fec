' Stand-in for the VB6 compatibility library's ADODC data control (not to be had here): it opens the
' file named by the connection string's Data Source as an SQLite database and runs RecordSource.

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Class ADODC
        Inherits Control

        Public Event WillChangeRecord(ByVal adReason As ADODB.EventReasonEnum, ByVal cRecords As Integer, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset)
        Public Event RecordChangeComplete(ByVal adReason As ADODB.EventReasonEnum, ByVal cRecords As Integer, ByVal pError As ADODB.Error, ByRef adStatus As ADODB.EventStatusEnum, ByVal pRecordset As ADODB.Recordset)

        ' set by the designer and kept
        Public Property BOFAction As BOFActionEnum
        Public Property EOFAction As EOFActionEnum
        Public Property Orientation As OrientationEnum
        Public Property CommandTimeout As Integer
        Public Property CursorLocation As ADODB.CursorLocationEnum
        Public Property CursorType As ADODB.CursorTypeEnum
        Public Property LockType As ADODB.LockTypeEnum
        Public Property Mode As ADODB.ConnectModeEnum
        Public Property UserName As String

        Public Property CommandType As ADODB.CommandTypeEnum
        Public Property ConnectionString As String
        Public Property RecordSource As String
        ' one recordset across Refreshes, so that its handlers stay joined
        Public ReadOnly Property Recordset As New ADODB.Recordset

        Public Overrides Sub Refresh()
            Recordset.Open(RecordSource, Regex.Match(ConnectionString, "Data Source=([^;]*)").Groups(1).Value, Me)
        End Sub

        Friend Sub Changing(ByVal adReason As ADODB.EventReasonEnum)
            RaiseEvent WillChangeRecord(adReason, 1, ADODB.EventStatusEnum.adStatusOK, Recordset)
        End Sub

        Friend Sub Changed(ByVal adReason As ADODB.EventReasonEnum)
            RaiseEvent RecordChangeComplete(adReason, 1, Nothing, ADODB.EventStatusEnum.adStatusOK, Recordset)
        End Sub

        Public Enum BOFActionEnum
            adDoMoveFirst = 0
        End Enum

        Public Enum EOFActionEnum
            adDoMoveLast = 0
        End Enum

        Public Enum OrientationEnum
            adHorizontal = 0
        End Enum
    End Class
End Namespace
