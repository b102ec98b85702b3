' Stand-in for DataAcc.OleDataAcc, the database access class of an outside library that can't be
' had: only the error details that clsLog.WriteLog(OleDataAcc) writes.
Namespace DataAcc
    Public Class OleDataAcc
        ''' <summary>The message of the last database error.</summary>
        Public Property ErroMessage As String
        ''' <summary>The stack trace of the last database error.</summary>
        Public Property StackTrace As String
    End Class
End Namespace
