' Runs a three-step scan check for one PDS. The operator enters a PDS number, then scans a skid
' label and an EKB code for each order line; once the last line matches, the lines are written to
' TB_CHECK_SEQ with dvcheck=1. txtPDS_KeyPress accepts a PDS only if it is in TB_SCP_ORDER, has
' passed fgcheck and is not yet DV-checked, then fills ListView1 and the labels that hold expected
' values. txtSkid_KeyPress and txtEKB_KeyPress compare each scan with those labels, and CurrentRow
' walks down the list. Every mismatch calls LOCK, which sets the 'DV Scan' flag in TB_MENU_LOCK;
' the timer polls that flag through CheckLOCK and makes the inputs read-only while it is set.
Imports System.Data.SqlClient
Imports System.Net.Sockets
Imports System.Net
Imports System.Drawing.Bitmap
Imports System.Text.RegularExpressions
Public Class Form5
    ''' <summary>
    ''' Connection shared by the form, used only by txtPDS_KeyPress, which opens it and closes it in
    ''' its Finally block. The other query methods build their own connections.
    ''' </summary>
    Dim connString As String = GetSQL.ConnectString
    Dim conn As SqlConnection = New SqlConnection(connString)
    Dim Rows As Integer
    Dim CurrentRow As Integer
    ''' <summary>
    ''' IPHost and Host are filled by GetIPAddress and read only by LOCK, which writes them into
    ''' TB_MENU_LOCK.
    ''' </summary>
    Dim IPHost As String
    Dim Host As String

    ''' <summary>
    ''' Skid and EKB entry stay disabled until a PDS is accepted, which forces the order PDS, then
    ''' skid, then EKB.
    ''' </summary>
    Private Sub Form5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ListView1.View = View.Details
        ListView1.FullRowSelect = True
        txtSkid.Enabled = False
        txtEKB.Enabled = False

    End Sub

    ''' <summary>
    ''' Closing the form shows the owner again, if it has one, so the calling screen returns.
    ''' </summary>
    Private Sub Form5_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        If Me.Owner IsNot Nothing Then
            Me.Owner.Show()
        End If
    End Sub
    ''' <summary>
    ''' Returns the order rows for one PDS and line. The LEFT JOIN keeps a row even when
    ''' TB_MASTER_MATERIAL has no match; the missing material then reads as DBNull, and ToString
    ''' turns it into an empty string.
    ''' </summary>
    Public Function GetPartList(ByVal PDS As String, ByVal LineNo As Integer) As List(Of PartInfo)

        Dim partList As New List(Of PartInfo)
        Using connect As New SqlConnection(GetSQL.ConnectString)

            Dim query As String = "SELECT A.[part-no], A.[sequence],B.material " & _
                                  "FROM TB_SCP_ORDER  A " & _
                                  "LEFT JOIN TB_MASTER_MATERIAL B ON A.[part-no]=B.customer_material " & _
                                  "WHERE A.[pds-number] = @pds AND A.[line-no]=@line"

            Dim cmd As New SqlCommand(query, connect)
            cmd.Parameters.AddWithValue("@pds", PDS)
            cmd.Parameters.AddWithValue("@line", LineNo)
            connect.Open()

            Dim reader As SqlDataReader = cmd.ExecuteReader()
            ' Every matching row becomes a PartInfo. The callers copy each one into the same
            ' labels, so only the last row read stays on screen.
            Do While reader.Read()
                Dim part As New PartInfo
                part.xPartNo = reader("part-no").ToString
                part.xSequence = reader("sequence").ToString
                part.xSAP = reader("material").ToString

                partList.Add(part)

            Loop
            reader.Close()
            connect.Close()
        End Using

        Return partList
    End Function
    ''' <summary>
    ''' Checks the skid scan against the expected line number, part and sequence in the labels. On a
    ''' match it unlocks EKB entry; on any mismatch it resets the skid box.
    ''' </summary>
    Private Sub txtSkid_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtSkid.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If txtSkid.Text <> "" Then
                Try
                    ' A skid label holds four fields split on "$": line number, part number with
                    ' dashes, a third field that is not compared, and a value compared
                    ' to lbSeq. For example "2$12-345$X$7" passes only when lbNo is 2, lbPart is
                    ' "12-345" and lbSeq is "7". Any other field count is treated as a bad format.
                    Dim Pattern As String() = txtSkid.Text.Split("$")
                    Dim TextSkid As String
                    ' A non-numeric first field counts as a bad format too.
                    If Pattern.Length = 4 AndAlso IsNumeric(Pattern(0)) Then
                        Dim SkidNo As Integer = Pattern(0)
                        Dim SkidPart As String = Pattern(1)
                        Dim SkidSeq As String = Pattern(3)

                        If SkidNo = lbNo.Text Then
                            If SkidPart = lbPart.Text Then
                                If SkidSeq = lbSeq.Text Then
                                    ' Only a full match moves the flow on: the skid box is
                                    ' disabled and the EKB box takes focus, and the skid text
                                    ' stays in place for txtEKB_KeyPress to store.
                                    txtSkid.Enabled = False
                                    txtEKB.Enabled = True
                                    txtEKB.Focus()
                                Else
                                    ' Each mismatch branch follows the same order. It locks the
                                    ' menu, hands the event with "ERROR" to GetSQL.CmdExecute,
                                    ' clears and refocuses the skid box, and then shows the
                                    ' message.
                                    TextSkid = "Skid : " & txtSkid.Text & " Skid SEQ ไม่ถูกต้อง"
                                    LOCK()
                                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "Skid", txtSkid.Text, "ERROR", TextSkid, "DV")
                                    txtSkid.Text = Nothing
                                    txtSkid.Focus()
                                    MsgBox(TextSkid)

                                End If

                            Else
                                TextSkid = "Skid : " & txtSkid.Text & " Skid Part ไม่ถูกต้อง"
                                LOCK()
                                GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "Skid", txtSkid.Text, "ERROR", TextSkid, "DV")
                                txtSkid.Text = Nothing
                                txtSkid.Focus()
                                MsgBox(TextSkid)
                            End If
                        Else
                            TextSkid = "Skid : " & txtSkid.Text & " Skid ลำดับไม่ถูกต้อง"
                            LOCK()
                            GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "Skid", txtSkid.Text, "ERROR", TextSkid, "DV")
                            txtSkid.Text = Nothing
                            txtSkid.Focus()
                            MsgBox(TextSkid)
                        End If

                    Else
                        TextSkid = "Skid : " & txtSkid.Text & " Skid Barcode ผิดรูปแบบ"
                        LOCK()
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "Skid", txtSkid.Text, "ERROR", TextSkid, "DV")
                        txtSkid.Text = Nothing
                        txtSkid.Focus()
                        MsgBox(TextSkid)
                    End If
                Catch ex As Exception
                    ' Any exception is only shown. The skid box keeps its text and state, so the
                    ' operator can press Enter again.
                    MsgBox(ex.Message)
                End Try
            End If

            ' Marking Enter as handled stops it from being processed further by the text box.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Validates a PDS number in stages: existence in the SCP order, FG status, then DV status.
    ''' Only a PDS that passes all three loads its lines and enables skid scanning.
    ''' </summary>
    Private Sub txtPDS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPDS.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            Dim PDSNo As String = txtPDS.Text.Trim()
            ' An empty or all-space entry resets the scan fields and the list but does not lock
            ' the menu.
            If PDSNo = "" Then
                MessageBox.Show("กรุณากรอก PDS Number")
                txtSkid.Text = Nothing
                txtEKB.Text = Nothing
                txtSkid.Enabled = False
                txtEKB.Enabled = False
                ListView1.Items.Clear()
                txtPDS.Text = Nothing

                Exit Sub
            End If
            Try
                ' The Finally below closes this shared connection on every path, including each
                ' Exit Sub inside the Try.
                conn.Open()
                ' ตรวจสอบว่าใน SCP order มี PDS หรือไม่ก่อน
                If CheckPDS_SCP(txtPDS.Text) Then
                    ' ถ้ามี PDS ใน SCP Order มีสถานะ fgcheck=1 จริง  ให้ทำ dvcheck ต่อไป
                    If Not CheckPDS_FG_Status(txtPDS.Text) Then
                        Dim strMsgerror As String = "PDS : " & txtPDS.Text & " ยังไม่ได้ผ่านการตรวจสอบจาก FG"
                        ' The alert goes to TelegramModule.sendStickerErrorDV before the lock and
                        ' the message box, with "Alert : " in front of the text.
                        TelegramModule.sendStickerErrorDV("Alert : " & strMsgerror)

                        LOCK()
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "ERROR", strMsgerror, "DV")
                        MessageBox.Show(strMsgerror)
                        txtSkid.Text = Nothing
                        txtEKB.Text = Nothing
                        txtSkid.Enabled = False
                        txtEKB.Enabled = False
                        ListView1.Items.Clear()
                        txtPDS.Text = Nothing


                        Exit Sub
                    End If

                    ' An already DV-checked PDS is reported and logged as OK without a lock.
                    ' txtPDS stays enabled with its text, so another number can be entered.
                    If CheckPDS_DV_Status(txtPDS.Text) Then
                        ' ถ้าสถานะ DV PASS แล้วให้แจ้งไม่ต้องสแกนซ้ำ
                        Dim strMsg As String = "PDS No.: " & txtPDS.Text & vbCrLf & " ถูกตรวจสอบแล้ว"
                        MessageBox.Show(strMsg)
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "OK", strMsg, "DV")

                        ListView1.Items.Clear()


                        Exit Sub
                    Else
                        'Next Logic
                        Dim strMsgOK As String = "PDS No.: " & txtPDS.Text & " ถูกต้อง"
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "OK", strMsgOK, "DV")

                        ' Reads every line of the PDS, not one line, to build the list that
                        ' CurrentRow walks. The ListView columns are 0 line-no, 1 part-no, 2
                        ' sequence, 3 kanban-no, 4 checked flag starting at "0", 5 material, 6
                        ' skid and 7 EKB. Columns 6 and 7 start empty and are filled by
                        ' txtEKB_KeyPress.
                        Dim command As New SqlCommand("SELECT A.[line-no], A.[part-no], B.material,A.[kanban-no], A.sequence " & _
                                                        "FROM TB_SCP_ORDER A " & _
                                                        "LEFT JOIN TB_MASTER_MATERIAL B ON A.[part-no]=B.customer_material " & _
                                                        "WHERE A.[pds-number] = @pds", conn)
                        command.Parameters.AddWithValue("@pds", PDSNo)
                        ' This query takes the trimmed PDSNo, while the checks above and
                        ' GetPartList take txtPDS.Text as typed.
                        Dim reader As SqlDataReader = command.ExecuteReader
                        ListView1.Items.Clear()
                        Do While reader.Read
                            Dim item As New ListViewItem(reader("line-no").ToString)
                            item.SubItems.Add(reader("part-no").ToString)
                            item.SubItems.Add(reader("sequence").ToString)
                            item.SubItems.Add(reader("kanban-no").ToString)
                            item.SubItems.Add(0)

                            item.SubItems.Add(reader("material").ToString)
                            item.SubItems.Add("")
                            item.SubItems.Add("")
                            ListView1.Items.Add(item)
                        Loop
                        reader.Close()
                        ' The first list row sets the expected line number. If no row is read,
                        ' lbNo keeps its earlier text.
                        Rows = ListView1.Items.Count
                        If ListView1.Items.Count > 0 Then
                            lbNo.Text = ListView1.Items.Item(0).Text
                        End If

                        ' lbNo.Text is converted to the Integer LineNo here. A non-numeric line-no
                        ' throws, and the Catch below reports it as a PDS error.
                        Dim partList = GetPartList(txtPDS.Text, lbNo.Text)
                        For Each partInfo As PartInfo In partList
                            lbSeq.Text = partInfo.xSequence
                            lbPart.Text = partInfo.xPartNo
                            lbSAP.Text = partInfo.xSAP
                        Next

                        ' CurrentRow 0 matches the row whose line-no was just copied into lbNo.
                        CurrentRow = 0

                        ' Locking the PDS box keeps the loaded list tied to one PDS until the run
                        ' saves or btnClear resets it.
                        txtPDS.Enabled = False
                        txtSkid.Enabled = True
                        txtSkid.Focus()

                        Exit Sub

                    End If
                Else
                    ' ถ้าไม่พบ PDS นี้ใน SCP Order

                    Dim strMsgerror As String = "ไม่พบข้อมูลสำหรับ PDS นี้  : " & txtPDS.Text
                    ' A PDS missing from TB_SCP_ORDER is handled like the FG failure: alert, lock,
                    ' log, message, and reset. CheckPDS_SCP also returns False after a
                    ' SqlException, so a database error lands here as well.
                    TelegramModule.sendStickerErrorDV("Alert : " & strMsgerror)

                    LOCK()
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "ERROR", strMsgerror, "DV")

                    MessageBox.Show(strMsgerror)
                    txtSkid.Text = Nothing
                    txtEKB.Text = Nothing

                    txtSkid.Enabled = False
                    txtEKB.Enabled = False
                    ListView1.Items.Clear()
                    txtPDS.Text = Nothing
                    txtPDS.Focus()
                    Exit Sub
                End If
            Catch ex As Exception
                ' Any other exception locks the menu and clears only the PDS box; the list and the
                ' labels keep their contents.
                Dim strMsgerror As String = "เกิดข้อผิดพลาด  : " & ex.Message
                TelegramModule.sendStickerErrorDV("Alert : " & strMsgerror)
                LOCK()
                GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "ERROR", strMsgerror, "DV")
                txtPDS.Text = Nothing
                txtPDS.Focus()
                MessageBox.Show(strMsgerror)
                Exit Sub

            Finally
                conn.Close()

            End Try

        End If
    End Sub

    ''' <summary>
    ''' True when TB_CHECK_SEQ holds at least one row with this tag007 number and dvcheck=1. A
    ''' Nothing tag is sent as an empty string.
    ''' </summary>
    Public Function GetTAG007_DV(ByVal TAG007 As String) As Boolean
        Dim TestTAG007 As Boolean
        Dim conn As SqlConnection = New SqlConnection(GetSQL.ConnectString)
        Try
            conn.Open()
            Dim query As String = "SELECT * FROM TB_CHECK_SEQ where [tag007-number]=@tag" & " and dvcheck=1"
            Dim command As New SqlCommand(query, conn)
            command.Parameters.AddWithValue("@tag", If(TAG007, ""))
            Dim reader As SqlDataReader = command.ExecuteReader
            ' One row is enough. The loop exits after the first read, so the result only says
            ' whether a match exists.
            Do While reader.Read
                conn.Close()
                TestTAG007 = True
                Exit Do
            Loop
            conn.Close()
        Catch EX As SqlException
            conn.Close()
            MsgBox(EX.Message)
        End Try

        Return TestTAG007
    End Function

    ''' <summary>
    ''' Returns the form to its start state: only PDS entry is enabled, and the list and
    ''' expected-value labels are empty.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txtPDS.Text = Nothing
        txtSkid.Text = Nothing
        txtEKB.Text = Nothing
        txtSkid.Enabled = False
        txtPDS.Enabled = True
        txtEKB.Enabled = False
        ListView1.Items.Clear()
        lbSeq.Text = Nothing
        lbNo.Text = Nothing
        lbPart.Text = Nothing
        lbSAP.Text = Nothing
        txtPDS.Focus()
    End Sub

    ''' <summary>
    ''' True when TB_CHECK_SEQ already holds any row for this PDS, whatever its dvcheck.
    ''' txtEKB_KeyPress uses it to choose between updating rows and inserting them. A SqlException
    ''' shows a message and gives False.
    ''' </summary>
    Public Function CheckPDS(ByVal PDS As String) As Boolean
        Dim TestPDS As Boolean
        Dim conn As SqlConnection = New SqlConnection(GetSQL.ConnectString)
        Try
            conn.Open()
            Dim query As String = "SELECT * FROM TB_CHECK_SEQ WHERE [pds-number]=@pds "
            Dim command As New SqlCommand(query, conn)
            command.Parameters.AddWithValue("@pds", If(PDS, ""))
            Dim reader As SqlDataReader = command.ExecuteReader
            Do While reader.Read
                conn.Close()
                TestPDS = True
                Exit Do
            Loop
            conn.Close()
        Catch EX As SqlException
            conn.Close()
            MsgBox(EX.Message)
        End Try
        Return TestPDS

    End Function
    ''' <summary>
    ''' The GROUP BY returns one row per distinct dvcheck value, and only the first is read. The
    ''' ORDER BY puts an unchecked line first, so a PDS is checked only when all its lines are. A
    ''' NULL dvcheck becomes an empty string, which does not convert to Boolean and throws past the
    ''' SqlException handler. A SqlException gives False.
    ''' </summary>
    Public Function CheckPDS_DV_Status(ByVal PDS As String) As Boolean
        Using conn As SqlConnection = New SqlConnection(GetSQL.ConnectString)
            Try
                conn.Open()

                ' Use parameterized SQL query
                Dim query As String = "SELECT dvcheck FROM TB_CHECK_SEQ WHERE [pds-number] = @pds group by [pds-number],dvcheck ORDER BY dvcheck"
                Using command As New SqlCommand(query, conn)
                    ' Add parameter to SQL command
                    command.Parameters.AddWithValue("@pds", PDS)

                    Using reader As SqlDataReader = command.ExecuteReader
                        If reader.Read Then
                            Return CBool(reader("dvcheck").ToString)
                        Else
                            Return False
                        End If
                    End Using
                End Using
            Catch ex As SqlException
                MsgBox(ex.Message)
                Return False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same rules as CheckPDS_DV_Status, applied to fgcheck, but without the ORDER BY.
    ''' </summary>
    Public Function CheckPDS_FG_Status(ByVal PDS As String) As Boolean
        Using conn As SqlConnection = New SqlConnection(GetSQL.ConnectString)
            Try
                conn.Open()

                ' Use parameterized SQL query
                Dim query As String = "SELECT fgcheck FROM TB_CHECK_SEQ WHERE [pds-number] = @pds group by [pds-number],fgcheck "
                Using command As New SqlCommand(query, conn)
                    ' Add parameter to SQL command
                    command.Parameters.AddWithValue("@pds", PDS)

                    Using reader As SqlDataReader = command.ExecuteReader
                        If reader.Read Then
                            Return CBool(reader("fgcheck").ToString)
                        Else
                            Return False
                        End If
                    End Using
                End Using
            Catch ex As SqlException
                MsgBox(ex.Message)
                Return False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same existence test as CheckPDS, run against TB_SCP_ORDER. txtPDS_KeyPress uses it as the
    ''' first gate for a PDS.
    ''' </summary>
    Public Function CheckPDS_SCP(ByVal PDS As String) As Boolean
        Dim TestPDS As Boolean
        Dim conn As SqlConnection = New SqlConnection(GetSQL.ConnectString)
        Try
            conn.Open()
            Dim query As String = "SELECT * FROM TB_SCP_ORDER WHERE [pds-number]=@pds "
            Dim command As New SqlCommand(query, conn)
            command.Parameters.AddWithValue("@pds", If(PDS, ""))
            Dim reader As SqlDataReader = command.ExecuteReader
            Do While reader.Read
                conn.Close()
                TestPDS = True
                Exit Do
            Loop
            conn.Close()
        Catch EX As SqlException
            conn.Close()
            MsgBox(EX.Message)
        End Try
        Return TestPDS
    End Function

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Application.Exit()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If ListView1.Items.Count > 0 Then
            Dim Result = MsgBox("ข้อมูลยังไม่บันทึก" & vbCrLf & " คุณต้องการออกจากหน้านี้" & vbCrLf & "ใช่หรือไม่?", MsgBoxStyle.YesNo)
            If Result = MsgBoxResult.Yes Then
                Form1.Show()
                Me.Close()
            End If

        Else
            Form1.Show()
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Acts only when the timer has shown the lock. It opens DVLogin and hides this form, leaving
    ''' its scan state as it is.
    ''' </summary>
    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If lbLock.Text = "LOCK" Then
            DVLogin.Show()
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Host takes the machine name and IPHost takes the first IPv4 address in the host entry list.
    ''' When no IPv4 address exists, a message is shown and IPHost keeps its earlier value, Nothing
    ''' at first, which LOCK sends as an empty string.
    ''' </summary>
    Private Sub GetIPAddress()
        ' Get the host name
        Dim strHostName As String = Dns.GetHostName()
        Host = strHostName

        ' Get the IP
        Dim hostEntry As System.Net.IPHostEntry = Dns.GetHostEntry(strHostName)
        ' Get the first IPv4 address
        For Each ip As System.Net.IPAddress In hostEntry.AddressList
            If ip.AddressFamily = Sockets.AddressFamily.InterNetwork Then
                IPHost = ip.ToString()
                Return
            End If
        Next

        MessageBox.Show("No IPv4 address found.")

    End Sub

    ''' <summary>
    ''' Sets IsLocked=1 on the 'DV Scan' row of TB_MENU_LOCK, with this machine's name, its IP
    ''' address and the server time. The timer picks up the flag on its next tick.
    ''' </summary>
    Private Sub LOCK()
        GetIPAddress()
        Dim sqlConn As New SqlConnection()
        Dim sqlCmd As New SqlCommand()
        Try
            sqlConn.ConnectionString = GetSQL.ConnectString


            sqlConn.Open()
            sqlCmd.Connection = sqlConn
            sqlCmd.CommandText = "UPDATE TB_MENU_LOCK SET IsLocked=1,UserBy=''" & _
                            ",HostBy=@host,IPAddress=@ip,LockedTime=GETDATE() WHERE [MenuName]='DV Scan'"
            sqlCmd.Parameters.AddWithValue("@host", If(Host, ""))
            sqlCmd.Parameters.AddWithValue("@ip", If(IPHost, ""))




            sqlCmd.ExecuteNonQuery()
        Catch ex As Exception

            ' Errors are shown but not rethrown, so the caller's error path goes on to log and
            ' report the original failure.
            MessageBox.Show("Error..." & ex.Message, "Update Records")
        Finally
            sqlConn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' ExecuteScalar reads IsLocked from the first row only. A missing row or a NULL gives False,
    ''' as does a SqlException after its message.
    ''' </summary>
    Private Function CheckLOCK() As Boolean
        Using conn As SqlConnection = New SqlConnection(GetSQL.ConnectString)
            Try
                conn.Open()

                Dim query As String = "SELECT IsLocked FROM TB_MENU_LOCK WHERE MenuName='DV Scan'"
                Using command As New SqlCommand(query, conn)
                    Dim result As Object = command.ExecuteScalar()
                    If result IsNot Nothing AndAlso Not IsDBNull(result) Then
                        Return Convert.ToBoolean(result)
                    Else
                        Return False
                    End If
                End Using
            Catch ex As SqlException
                MsgBox(ex.Message)
                Return False
            End Try
        End Using

    End Function

    Private Sub Timer1_Tick_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer waits while CheckLOCK shows an error box, so boxes do not stack up tick by tick.
        Timer1.Stop()
        Try
            ' The lock switches the boxes to ReadOnly rather than changing Enabled. The Enabled
            ' pattern that steps PDS, skid and EKB is left alone and works again once the flag
            ' clears.
            If CheckLOCK() = True Then
                txtPDS.ReadOnly = True
                txtSkid.ReadOnly = True
                txtEKB.ReadOnly = True
                lbLock.Text = "LOCK"
            Else
                txtPDS.ReadOnly = False
                txtSkid.ReadOnly = False
                txtEKB.ReadOnly = False
                lbLock.Text = ""
            End If


        Catch ex As Exception

        End Try
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Compares the EKB scan with lbPart without its dashes. On a match it marks the current row
    ''' and either moves to the next row or, on the last row, saves the whole PDS.
    ''' </summary>
    Private Sub txtEKB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEKB.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If txtEKB.Text <> "" Then
                ' For example, lbPart "12-345" gives Partcode "12345", so only a scan of exactly
                ' "12345" passes.
                Dim Partcode As String = lbPart.Text.Replace("-", "")
                If txtEKB.Text = Partcode Then
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "EBK", txtEKB.Text, "OK", "EBK : " & txtEKB.Text & " ถูกต้อง!", "DV")
                    ' Stores the result on the row: column 4 becomes "True", and columns 6 and 7
                    ' take the accepted skid and EKB. The save loops below read these columns.
                    ListView1.Items(CurrentRow).SubItems(4).Text = "True"
                    ListView1.Items(CurrentRow).SubItems(6).Text = txtSkid.Text
                    ListView1.Items(CurrentRow).SubItems(7).Text = txtEKB.Text

                    txtEKB.Enabled = True
                    txtEKB.Text = Nothing
                    txtEKB.Text = Nothing
                    txtEKB.Enabled = False
                    txtEKB.Focus()
                    ' When CurrentRow is the last index, every row has matched, so the PDS is
                    ' saved. For example, with 3 rows the save runs after the match at CurrentRow
                    ' 2.
                    If CurrentRow = ListView1.Items.Count - 1 Then

                        'If PDS ยังไม่เคยผ่าน dvcheck ="0" ให้ทำงานต่อไป

                        If CheckPDS(txtPDS.Text) Then
                            If Not CheckPDS_DV_Status(txtPDS.Text) Then
                                ' One connection and one transaction take every row: when a write
                                ' fails, closing the connection rolls the others back.
                                Dim sqlConn As New SqlConnection()
                                Try
                                    sqlConn.ConnectionString = GetSQL.ConnectString
                                    sqlConn.Open()
                                    Dim sqlTransaction As SqlTransaction = sqlConn.BeginTransaction()
                                    ' Each list row updates the TB_CHECK_SEQ rows with the same
                                    ' PDS, line-no (column 0) and sequence (column 2), and sets
                                    ' their skid barcode from column 6.
                                    For L = 0 To ListView1.Items.Count - 1
                                        Dim line As String = ListView1.Items(L).SubItems(0).Text
                                        Dim seq As String = ListView1.Items(L).SubItems(2).Text
                                        Dim Skid As String = ListView1.Items(L).SubItems(6).Text

                                        Dim sqlCmd As New SqlCommand()

                                        sqlCmd.Connection = sqlConn
                                        sqlCmd.Transaction = sqlTransaction
                                        sqlCmd.CommandText = "UPDATE TB_CHECK_SEQ SET dvcheck=1,[dvcheck-date]=GETDATE(),[skid-barcode]=@skid" & _
                                            " WHERE [pds-number]=@pds" & _
                                            " AND [line-no]=@line" & _
                                            " AND [sequence]=@seq" & _
                                            "  "
                                        sqlCmd.Parameters.AddWithValue("@skid", If(Skid, ""))
                                        sqlCmd.Parameters.AddWithValue("@pds", If(txtPDS.Text, ""))
                                        sqlCmd.Parameters.AddWithValue("@line", If(line, ""))
                                        sqlCmd.Parameters.AddWithValue("@seq", If(seq, ""))

                                        sqlCmd.ExecuteNonQuery()
                                    Next
                                    sqlTransaction.Commit()
                                Catch ex As Exception
                                    MessageBox.Show("Error..." & ex.Message, "Insert Records")
                                    ' A failed save leaves the list, labels and boxes as they are,
                                    ' and no success entry is handed to GetSQL.CmdExecute.
                                    Exit Sub
                                Finally
                                    sqlConn.Close()
                                End Try
                            End If

                        Else
                            ' One connection and one transaction take every row: when a write
                            ' fails, closing the connection rolls the others back.
                            Dim sqlConn As New SqlConnection()
                            Try
                                sqlConn.ConnectionString = GetSQL.ConnectString
                                sqlConn.Open()
                                Dim sqlTransaction As SqlTransaction = sqlConn.BeginTransaction()
                                For L = 0 To ListView1.Items.Count - 1
                                    Dim line As String = ListView1.Items(L).SubItems(0).Text
                                    Dim Seq As String = ListView1.Items(L).SubItems(2).Text
                                    Dim KB As String = ListView1.Items(L).SubItems(3).Text
                                    Dim Skid As String = ListView1.Items(L).SubItems(6).Text

                                    Dim EKB As String = ListView1.Items(L).SubItems(7).Text

                                    Dim sqlCmd As New SqlCommand()

                                    sqlCmd.Connection = sqlConn
                                    sqlCmd.Transaction = sqlTransaction
                                    ' With no rows yet for this PDS, each list row is inserted
                                    ' already DV-checked. [part-code] takes the kanban-no from
                                    ' column 3, and [ekb-number] takes the scanned EKB from column
                                    ' 7.
                                    sqlCmd.CommandText = "INSERT INTO TB_CHECK_SEQ([pds-number],[line-no],[ekb-number],[part-code],[skid-barcode],sequence,dvcheck,[dvcheck-date])" & _
                                                        "VALUES(@pds,@line,@ekb,@part,@skid,@seq,1,GETDATE())"
                                    sqlCmd.Parameters.AddWithValue("@pds", If(txtPDS.Text, ""))
                                    sqlCmd.Parameters.AddWithValue("@line", If(line, ""))
                                    sqlCmd.Parameters.AddWithValue("@ekb", If(EKB, ""))
                                    sqlCmd.Parameters.AddWithValue("@part", If(KB, ""))
                                    sqlCmd.Parameters.AddWithValue("@skid", If(Skid, ""))
                                    sqlCmd.Parameters.AddWithValue("@seq", If(Seq, ""))
                                    sqlCmd.ExecuteNonQuery()
                                Next
                                sqlTransaction.Commit()
                            Catch ex As Exception
                                MessageBox.Show("Error..." & ex.Message, "Insert Records")
                                Exit Sub
                            Finally
                                sqlConn.Close()
                            End Try
                        End If
                        ' This runs after either write path, or after none when the PDS was
                        ' already DV-checked. It logs OK, reports success and resets the form for
                        ' the next PDS.
                        Dim strMsg As String = "PDS : " & txtPDS.Text & " ตรวจสอบและบันทึกลงฐานข้อมูลสำเร็จ!!"
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "OK", strMsg, "DV")

                        MsgBox("ตรวจสอบและบันทึกลงฐานข้อมูลสำเร็จ!")
                        txtPDS.Text = Nothing
                        txtEKB.Text = Nothing
                        txtSkid.Text = Nothing

                        txtPDS.Enabled = True
                        txtEKB.Enabled = False
                        txtSkid.Enabled = False
                        ListView1.Items.Clear()
                        lbSeq.Text = Nothing
                        lbLabel.Text = Nothing
                        lbNo.Text = Nothing
                        lbPart.Text = Nothing
                        lbSAP.Text = Nothing
                        txtPDS.Focus()
                        Exit Sub
                    Else

                        ' The next row's line-no becomes the expected line; the conversion to
                        ' Integer throws if column 0 is not numeric. The expected part, sequence
                        ' and material then come from GetPartList for that line, so rows that
                        ' share a line number all show the last order row read for it.
                        CurrentRow = CurrentRow + 1
                        Dim NewLineNo As Integer = ListView1.Items(CurrentRow).SubItems(0).Text
                        lbNo.Text = NewLineNo
                        Dim partList = GetPartList(txtPDS.Text, NewLineNo)
                        For Each partInfo As PartInfo In partList
                            lbSeq.Text = partInfo.xSequence
                            lbPart.Text = partInfo.xPartNo
                            lbSAP.Text = partInfo.xSAP

                        Next
                    End If


                Else
                    ' On a wrong EKB, the alert adds the PDS and line number, the menu is locked,
                    ' and only the EKB box is cleared. The accepted skid stays, so the operator
                    ' rescans just the EKB for the same row.
                    Dim strMsgerror As String = "Part ใน EKB : " & txtEKB.Text & " ไม่ถูกต้อง!"
                    TelegramModule.sendStickerErrorDV("PDS : " & txtPDS.Text & vbCrLf & "Line No: " & lbNo.Text & vbCrLf & "Alert : " & strMsgerror)

                    LOCK()
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "EKB", txtEKB.Text, "ERROR", strMsgerror, "DV")
                    MessageBox.Show(strMsgerror)

                    txtEKB.Text = Nothing
                    txtEKB.Focus()


                    Exit Sub
                End If
                ' After a match that is not the last row, control returns to skid entry for the
                ' new CurrentRow.
                txtEKB.Enabled = False
                txtEKB.Text = Nothing
                txtSkid.Text = Nothing
                txtSkid.Enabled = True

                txtSkid.Focus()
            End If


            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' With rows still loaded, the operator must confirm before leaving, and the form is closed.
    ''' Form5_Closed then shows the owner if there is one. With an empty list the form is only
    ''' hidden, so this instance keeps its state.
    ''' </summary>
    Private Sub MenuItem1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        If ListView1.Items.Count > 0 Then
            Dim Result = MsgBox("ข้อมูลยังไม่บันทึก" & vbCrLf & " คุณต้องการออกจากหน้านี้" & vbCrLf & "ใช่หรือไม่?", MsgBoxStyle.YesNo)
            If Result = MsgBoxResult.Yes Then
                Form1.Show()
                Me.Close()
            End If

        Else
            Form1.Show()
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Ends the whole application from this screen, not just this form.
    ''' </summary>
    Private Sub MenuItem2_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Application.Exit()
    End Sub
End Class
