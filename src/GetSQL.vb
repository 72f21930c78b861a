' Writes one row to TB_CHECK_ACTIVITY_LOG per call. Each call opens and closes its own connection
' from ConnectString, and the timestamp comes from the server's GETDATE(). Errors are shown in a
' message box and are not passed back to the caller.
Imports System.Data.SqlClient


Module GetSQL
    ''' <summary>
    ''' With Connect Timeout=180, Open can block for up to 180 seconds before it fails.
    ''' </summary>
    Public ConnectString As String = "Data Source=db-server.example;Initial Catalog=DB_SEQ;Persist Security Info=True;User ID=<db-user>;Password=<db-password>;Connect Timeout=180"
    Public Sub CmdExecute(sPds As String, sLineNo As String, sSequence As String, sBarcodeType As String, sBarcode As String, sTypeMessage As String, sMessage As String, sDepartment As String)
        ' Establish the connection
        Dim ConnectionDB As New SqlConnection(ConnectString)

        ' String sqlCmd used for creating the SQL command Insert into text
        Dim sqlCmd As String
        ' Create the INSERT SQL command String
        sqlCmd = "INSERT INTO TB_CHECK_ACTIVITY_LOG([pds-number],[line-no],[sequence],barcode_type,barcode,message_type,message,department,datesys) " & _
             "VALUES(@pds,@lineno,@sequence,@barcodetype,@barcode,@typemessage,@message,@department,GETDATE()) "
        ' Create the new command object using our sql command string and our connection object
        Dim cmdAddRecord As New SqlCommand(sqlCmd, ConnectionDB)
        ' Null arguments become empty strings, because a parameter whose value is Nothing counts
        ' as not supplied and the insert would fail.
        cmdAddRecord.Parameters.AddWithValue("@pds", If(sPds, ""))
        cmdAddRecord.Parameters.AddWithValue("@lineno", If(sLineNo, ""))
        cmdAddRecord.Parameters.AddWithValue("@sequence", If(sSequence, ""))
        cmdAddRecord.Parameters.AddWithValue("@barcodetype", If(sBarcodeType, ""))
        cmdAddRecord.Parameters.AddWithValue("@barcode", If(sBarcode, ""))
        cmdAddRecord.Parameters.AddWithValue("@typemessage", If(sTypeMessage, ""))
        cmdAddRecord.Parameters.AddWithValue("@message", If(sMessage, ""))
        cmdAddRecord.Parameters.AddWithValue("@department", If(sDepartment, ""))
        Try
            ConnectionDB.Open()
            cmdAddRecord.ExecuteNonQuery()
        Catch insert_error As Exception
            ' Failures from Open or from the insert end here, so the caller gets no signal and no
            ' row is written.
            MessageBox.Show("Error: " & insert_error.Message, "Insert Records")
        Finally
            ' Close runs only if Open succeeded, whether or not the insert threw.
            If ConnectionDB.State = ConnectionState.Open Then
                ConnectionDB.Close()
            End If
        End Try
    End Sub

End Module
