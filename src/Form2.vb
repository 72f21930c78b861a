' Runs a finished-goods scan for one PDS. The operator enters a PDS number, then scans an e-kanban
' and a tag for each order line, and finally the form writes the results to TB_CHECK_SEQ.
' ListView1 holds one row per order line and records each accepted tag and e-kanban. CurrentRow
' points at the row being scanned, and the labels lbNo, lbSeq, lbPart and lbSAP show that row's
' details, which come from GetPartList. Every scan outcome is logged through GetSQL.CmdExecute.
' Each rejected PDS, e-kanban or tag also sends an alert and calls LOCK, which sets the menu lock
' flag that Timer1 polls to make the inputs read-only.
Imports System.Data.SqlClient
Public Class Form2
    Private connString As String = GetSQL.ConnectString
    ''' <summary>
    ''' Form-level connection used only by txtPDS_KeyPress, which opens it in its Try and closes it
    ''' in Finally. The other queries create their own connections, and some of those locals are
    ''' also named conn and shadow this field.
    ''' </summary>
    Private conn As New SqlConnection(connString)
    Private Rows As Integer
    ''' <summary>
    ''' Index in ListView1 of the line now being scanned. It is reset to 0 when a PDS loads and
    ''' advanced after each accepted tag. Reaching Items.Count - 1 triggers the save.
    ''' </summary>
    Private CurrentRow As Integer
    ''' <summary>
    ''' IPHost and Host are filled by GetIPAddress and written into TB_MENU_LOCK by LOCK.
    ''' </summary>
    Dim IPHost As String
    Dim Host As String
    ''' <summary>
    ''' Detail view with full-row select shows every column of a line. The e-kanban and tag boxes
    ''' start disabled, so a PDS must be accepted first.
    ''' </summary>
    Private Sub Form2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.ListView1.View = View.Details
        Me.ListView1.FullRowSelect = True
        txtEKB.Enabled = False
        txtTAG.Enabled = False
    End Sub
    ''' <summary>
    ''' Brings back the owner form, if one was set, whenever this form closes, including the
    ''' confirmed exit in MenuItem1_Click.
    ''' </summary>
    Private Sub Form2_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Closed
        If Me.Owner IsNot Nothing Then
            Me.Owner.Show()
        End If
    End Sub
    ''' <summary>
    ''' Returns part number, sequence and material for one line of a PDS. Because of the LEFT JOIN,
    ''' a part with no material master row still comes back, and its material reads as an empty
    ''' string. Callers loop over the list and keep only the last row's values in the labels. An
    ''' empty list leaves the labels unchanged.
    ''' </summary>
    Function GetPartList(PDS As String, LineNo As Integer) As List(Of PartInfo)
        Dim PartInfos As New List(Of PartInfo)
        Using SqlConn As New SqlConnection(GetSQL.ConnectString)
            Dim strSql = "SELECT A.[part-no], A.[sequence],B.material FROM TB_SCP_ORDER  A LEFT JOIN TB_MASTER_MATERIAL B ON A.[part-no]=B.customer_material WHERE A.[pds-number] = @pds AND A.[line-no]=@line"
            Dim SqlCmd As New SqlCommand(strSql, SqlConn)
            SqlCmd.Parameters.AddWithValue("@pds", PDS)
            SqlCmd.Parameters.AddWithValue("@line", LineNo)
            SqlConn.Open()
            Dim SqlDat As SqlDataReader = SqlCmd.ExecuteReader
            While SqlDat.Read
                Dim PartInfo As New PartInfo
                PartInfo.xPartNo = SqlDat.Item("part-no").ToString()
                PartInfo.xSequence = SqlDat.Item("sequence").ToString()
                PartInfo.xSAP = SqlDat.Item("material").ToString()
                PartInfos.Add(PartInfo)
            End While
            SqlDat.Close()
            SqlConn.Close()
        End Using

        Return PartInfos
    End Function
    ''' <summary>
    ''' On Enter with a non-empty scan, checks the e-kanban against the displayed part number. A
    ''' match logs OK and hands focus to the tag box. A mismatch logs ERROR, alerts, locks the menu
    ''' and clears the box for a rescan.
    ''' </summary>
    Private Sub txtEKB_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEKB.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If txtEKB.Text <> "" Then
                ' Dashes are dropped before comparing, so a part shown as 12-345-6 accepts only
                ' the scan 123456.
                Dim Partcode As String = lbPart.Text.Replace("-", "")

                If txtEKB.Text = Partcode Then
                    Dim mess As String = "EBK :" + txtEKB.Text + " ถูกต้อง!"
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "EKB", txtEKB.Text, "OK", mess, "FG")
                    txtEKB.Enabled = False
                    txtTAG.Enabled = True
                    txtTAG.Focus()
                Else
                    Dim mess As String = "E-KB : " + txtEKB.Text + " ไม่ถูกต้อง"
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "EKB", txtEKB.Text, "ERROR", mess, "FG")
                    Dim Alert As String = "PDS : " + txtPDS.Text + vbCrLf + "Line No: " + lbNo.Text + vbCrLf + "Alert : " + mess
                    sendStickerErrorFG(Alert)
                    LOCK()
                    MsgBox(mess)
                    txtEKB.Text = ""
                    txtEKB.Focus()
                End If
            End If
            ' Marking the Enter key handled keeps it from reaching the text box, whether or not
            ' the scan was accepted.
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' On Enter, validates the PDS in two steps before loading its lines. First it must exist in
    ''' TB_SCP_ORDER. Then, if TB_CHECK_SEQ already marks it as FG-checked, the operator is told and
    ''' nothing loads.
    ''' </summary>
    Private Sub txtPDS_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPDS.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            Dim pds As String = txtPDS.Text.Trim()

            ' A blank entry resets the scan boxes and the list instead of querying.
            If pds = "" Then
                MessageBox.Show("กรุณากรอก PDS Number")

                txtEKB.Text = Nothing
                txtTAG.Text = Nothing
                txtEKB.Enabled = False
                txtTAG.Enabled = False
                ListView1.Items.Clear()

                txtPDS.Text = Nothing
                Exit Sub
            End If

            Try
                ' Opened here for the line query at 100. CheckPDS_SCP and CheckPDS_FG_Status use
                ' their own connections. The Finally below closes this one on every path,
                ' including the Exit Sub for an already-checked PDS.
                conn.Open()
                ' ตรวจสอบว่า PDS มีในระบบหรือไม่
                If CheckPDS_SCP(txtPDS.Text) = True Then

                    ' An already-checked PDS is logged as OK, not as an error. The list is
                    ' cleared, but the PDS box stays enabled and keeps its text.
                    If CheckPDS_FG_Status(txtPDS.Text) = True Then
                        Dim msgCheckedPDS As String = "PDS No.: " + txtPDS.Text + vbCrLf + " ถูกตรวจสอบแล้ว"
                        MessageBox.Show(msgCheckedPDS)
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "OK", msgCheckedPDS, "FG")
                        ListView1.Items.Clear()
                        Exit Sub
                    End If
                    Dim mess As String = "PDS No.: " + txtPDS.Text + " " + "ถูกต้อง"
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "OK", mess, "FG")
                    Dim cmd As New SqlCommand("SELECT A.[line-no], A.[part-no], B.material,A.[kanban-no], A.sequence FROM TB_SCP_ORDER A LEFT JOIN TB_MASTER_MATERIAL B ON A.[part-no]=B.customer_material WHERE A.[pds-number] = @pds", conn)
                    cmd.Parameters.AddWithValue("@pds", pds)

                    Dim reader As SqlDataReader = cmd.ExecuteReader()

                    ListView1.Items.Clear()

                    ' Column layout used by the tag handler and the insert: 0 line-no, 1 part-no,
                    ' 2 sequence, 3 kanban-no, 4 status (starts at 0, set to True on an accepted
                    ' tag), 5 material, 6 tag, 7 e-kanban. Columns 6 and 7 stay empty until
                    ' scanned.
                    While reader.Read()
                        Dim li As New ListViewItem(reader.Item("line-no").ToString())
                        li.SubItems.Add(reader.Item("part-no").ToString())
                        li.SubItems.Add(reader.Item("sequence").ToString())
                        li.SubItems.Add(reader.Item("kanban-no").ToString())
                        li.SubItems.Add(0)
                        li.SubItems.Add(reader.Item("material").ToString())
                        li.SubItems.Add("")
                        li.SubItems.Add("")
                        ListView1.Items.Add(li)
                    End While
                    reader.Close()
                    Rows = ListView1.Items.Count
                    ' The first listed line becomes the current line, matching CurrentRow = 0
                    ' below.
                    If ListView1.Items.Count > 0 Then
                        lbNo.Text = ListView1.Items(0).Text
                    End If
                    ' CInt requires lbNo to hold numeric text. A failure here lands in the Catch
                    ' below, which alerts and locks like any other error.
                    Dim partList As List(Of PartInfo) = GetPartList(txtPDS.Text, CInt(lbNo.Text))
                    For Each pinfo As PartInfo In partList
                        lbSeq.Text = pinfo.xSequence
                        lbPart.Text = pinfo.xPartNo
                        lbSAP.Text = pinfo.xSAP
                    Next
                    ' From here the form waits for the e-kanban of row 0. The PDS box stays
                    ' disabled until a save or btnClear re-enables it.
                    CurrentRow = 0
                    txtPDS.Enabled = False
                    txtEKB.Enabled = True
                    txtEKB.Focus()
                Else
                    ' Unknown PDS: the alert and lock come before the message box, then the error
                    ' is logged and the form is reset for a new PDS.
                    Dim msgNoPDS = "ไม่พบข้อมูลสำหรับ PDS นี้  : " + txtPDS.Text
                    Dim Alert As String = "Alert : " + msgNoPDS
                    sendStickerErrorFG(Alert)
                    LOCK()
                    MessageBox.Show(msgNoPDS)
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "ERROR", msgNoPDS, "FG")
                    txtEKB.Text = Nothing
                    txtTAG.Text = Nothing
                    txtEKB.Enabled = False
                    txtTAG.Enabled = False
                    ListView1.Items.Clear()

                    txtPDS.Text = Nothing
                    txtPDS.Focus()
                End If

            Catch ex As Exception
                ' Any exception in the lookup, such as a connection failure, is reported, alerted,
                ' locked and logged. The list and the scan boxes are not reset here.
                Dim msgError As String = "เกิดข้อผิดพลาด  : " + ex.Message
                Dim Alert As String = "Alert : " + msgError
                sendStickerErrorFG(Alert)
                LOCK()
                MessageBox.Show(msgError)
                GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "ERROR", msgError, "FG")
                txtPDS.Text = Nothing
                txtPDS.Focus()
            Finally
                conn.Close()
            End Try
        End If
    End Sub
    ''' <summary>
    ''' On Enter, runs four checks on a tag in order: not already FG-checked in TB_CHECK_SEQ, not
    ''' already scanned in this list, exactly three $-separated fields, and first field equal to the
    ''' current material. The first failure alerts, locks, logs and clears the tag box. Success
    ''' records the tag and then either moves to the next line or saves the whole PDS.
    ''' </summary>
    Private Sub txtTAG_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTAG.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If txtTAG.Text <> "" Then
                If GetTAG007_FG(txtTAG.Text) = True Then
                    Dim msgError As String = "TAG : " + txtTAG.Text + " ซ้ำ ในระบบ!"

                    Dim Alert As String = "PDS : " + txtPDS.Text + vbCrLf + "Line No: " + lbNo.Text + vbCrLf + "Alert : " + msgError
                    sendStickerErrorFG(Alert)
                    LOCK()
                    MessageBox.Show(msgError)
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "ERROR", msgError, "FG")
                    txtTAG.Text = Nothing
                    txtTAG.Focus()
                    Exit Sub
                End If
                ' Column 6 holds the tags accepted so far for this PDS. Unscanned rows hold an
                ' empty string, which never matches because the box is non-empty here.
                For rowIndex As Integer = 0 To ListView1.Items.Count - 1
                    Dim GetTAG As String = ListView1.Items(rowIndex).SubItems(6).Text
                    If GetTAG = txtTAG.Text Then
                        Dim msgError As String = "TAG : " + txtTAG.Text + " ซ้ำ ในตาราง!"

                        Dim Alert As String = "PDS : " + txtPDS.Text + vbCrLf + "Line No: " + lbNo.Text + vbCrLf + "Alert : " + msgError
                        sendStickerErrorFG(Alert)
                        LOCK()
                        MessageBox.Show(msgError)
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "ERROR", msgError, "FG")
                        txtTAG.Text = Nothing
                        txtTAG.Focus()
                        Exit Sub
                    End If
                Next
                ' For example, ABC$01$X splits into three fields and passes. A$B (two fields) and
                ' A$B$C$D (four fields) are rejected. A$$ still counts as three fields.
                Dim barcode() As String = txtTAG.Text.Split("$")
                If barcode.Length <> 3 Then
                    Dim msgError As String = "TAG : " + txtTAG.Text + " Format ไม่ถูกต้อง!"

                    Dim Alert As String = "PDS : " + txtPDS.Text + vbCrLf + "Line No: " + lbNo.Text + vbCrLf + "Alert : " + msgError
                    sendStickerErrorFG(Alert)
                    LOCK()
                    MessageBox.Show(msgError)
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "ERROR", msgError, "FG")
                    txtTAG.Text = Nothing
                    txtTAG.Focus()
                    Exit Sub
                End If
                If barcode.Length = 3 Then
                    Dim SAP As String = barcode(0)
                    ' Only the first field is checked. A tag beginning M100$ passes only while
                    ' lbSAP shows M100. When the part had no material row, lbSAP is empty and only
                    ' a tag starting with $ would match.
                    If SAP = lbSAP.Text Then
                        Dim mess As String = "TAG : " + txtTAG.Text + " ถูกต้อง!"
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "OK", mess, "FG")
                        ListView1.Items(Me.CurrentRow).SubItems(4).Text = "True"
                        ListView1.Items(Me.CurrentRow).SubItems(6).Text = txtTAG.Text
                        ListView1.Items(Me.CurrentRow).SubItems(7).Text = txtEKB.Text
                        txtEKB.Enabled = True
                        txtEKB.Text = Nothing
                        txtTAG.Text = Nothing
                        txtTAG.Enabled = False

                        txtEKB.Focus()

                        ' The last line is done, so the PDS is saved. If TB_CHECK_SEQ already has
                        ' rows for it, they are marked FG-checked. Otherwise one row per list line
                        ' is inserted.
                        If CurrentRow = ListView1.Items.Count - 1 Then
                            If CheckPDS(txtPDS.Text) = True Then
                                ' When the existing rows are already FG-checked, nothing is
                                ' written, yet the success message below is still shown.
                                If CheckPDS_FG_Status(txtPDS.Text) = False Then
                                    ' Each pass opens a fresh connection and runs the same UPDATE
                                    ' over every row of the PDS. No per-row value is used.
                                    For rowIndex As Integer = 0 To ListView1.Items.Count - 1
                                        Dim sqlConnectionn = New SqlConnection()
                                        Dim sqlCommand = New SqlCommand()
                                        Try
                                            sqlConnectionn.ConnectionString = GetSQL.ConnectString
                                            sqlConnectionn.Open()
                                            sqlCommand.Connection = sqlConnectionn

                                            sqlCommand.CommandText = "UPDATE TB_CHECK_SEQ SET fgcheck=1,[fgcheck-date]=GETDATE() WHERE [pds-number]=@pds"
                                            sqlCommand.Parameters.AddWithValue("@pds", txtPDS.Text)
                                            sqlCommand.ExecuteNonQuery()
                                        Catch ex As Exception
                                            MessageBox.Show("Error..." & ex.Message, "Insert Records")
                                            ' Exit Sub inside Try still runs Finally, so the
                                            ' connection closes. The form keeps its scanned rows
                                            ' and shows no success message.
                                            Exit Sub
                                        Finally
                                            sqlConnectionn.Close()
                                        End Try
                                    Next
                                End If
                            Else
                                ' One connection and one transaction take every row: when an
                                ' insert fails, closing the connection rolls the others back.
                                Dim sqlConnectionn = New SqlConnection()
                                Try
                                    sqlConnectionn.ConnectionString = GetSQL.ConnectString
                                    sqlConnectionn.Open()
                                    Dim sqlTransaction As SqlTransaction = sqlConnectionn.BeginTransaction()
                                    For rowIndex As Integer = 0 To ListView1.Items.Count - 1
                                        Dim line As String = ListView1.Items(rowIndex).SubItems(0).Text
                                        Dim seq As String = ListView1.Items(rowIndex).SubItems(2).Text
                                        Dim kb As String = ListView1.Items(rowIndex).SubItems(3).Text
                                        Dim tag As String = ListView1.Items(rowIndex).SubItems(6).Text
                                        Dim ekb As String = ListView1.Items(rowIndex).SubItems(7).Text
                                        Dim sqlCommand = New SqlCommand()
                                        sqlCommand.Connection = sqlConnectionn
                                        sqlCommand.Transaction = sqlTransaction
                                        ' Columns go into the insert as follows: column 0
                                        ' (line-no) to @line, 2 (sequence) to @seq, 3 (kanban-no)
                                        ' to [part-code], 6 to the tag and 7 to the e-kanban.
                                        sqlCommand.CommandText = "INSERT INTO TB_CHECK_SEQ([pds-number],[line-no],[ekb-number],[part-code],[tag007-number],sequence,fgcheck,[fgcheck-date])VALUES(@pds,@line,@ekb,@part,@tag,@seq,1,GETDATE())"
                                        sqlCommand.Parameters.AddWithValue("@pds", txtPDS.Text)
                                        sqlCommand.Parameters.AddWithValue("@line", line)
                                        sqlCommand.Parameters.AddWithValue("@ekb", ekb)
                                        sqlCommand.Parameters.AddWithValue("@part", kb)
                                        sqlCommand.Parameters.AddWithValue("@tag", tag)
                                        sqlCommand.Parameters.AddWithValue("@seq", seq)
                                        sqlCommand.ExecuteNonQuery()
                                    Next
                                    ' Commit runs only after every row's insert succeeded.
                                    sqlTransaction.Commit()
                                Catch ex As Exception
                                    MessageBox.Show("Error..." & ex.Message, "Insert Records")
                                    ' Leaving without a commit means no row of this PDS is saved.
                                    ' The list stays loaded, and the e-kanban box is enabled
                                    ' again.
                                    Exit Sub
                                Finally
                                    sqlConnectionn.Close()
                                End Try
                            End If
                            ' Success path: logs, confirms, then resets every box, label and the
                            ' list so the next PDS can be entered.
                            Dim mess1 As String = "PDS : " + txtPDS.Text + " ตรวจสอบและบันทึกลงฐานข้อมูลสำเร็จ!!"
                            GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "OK", mess1, "FG")
                            MsgBox("ตรวจสอบและบันทึกลงฐานข้อมูลสำเร็จ!")
                            txtPDS.Text = Nothing
                            txtEKB.Text = Nothing
                            txtTAG.Text = Nothing
                            txtPDS.Enabled = True
                            txtEKB.Enabled = False
                            txtTAG.Enabled = False
                            ListView1.Items.Clear()
                            lbSeq.Text = Nothing
                            lbLabel.Text = Nothing
                            lbNo.Text = Nothing
                            lbPart.Text = Nothing
                            lbSAP.Text = Nothing
                            txtPDS.Focus()
                            Exit Sub
                        End If

                        Me.CurrentRow = Me.CurrentRow + 1

                        ' Reads the next line's number from column 0. CInt needs it to be numeric
                        ' text.
                        Dim Lines As Integer = CInt(ListView1.Items(Me.CurrentRow).SubItems(0).Text)

                        lbNo.Text = Lines

                        ' Refreshes the labels for the new line. If no part rows are found, the
                        ' previous line's values stay shown.
                        Dim partList As List(Of PartInfo) = GetPartList(txtPDS.Text, Lines)
                        For Each pinfo As PartInfo In partList
                            lbSeq.Text = pinfo.xSequence
                            lbPart.Text = pinfo.xPartNo
                            lbSAP.Text = pinfo.xSAP
                        Next
                    Else
                        ' The tag's first field differs from the material expected for the current
                        ' line.
                        Dim msgError As String = "Part ใน TAG : " + txtTAG.Text + " ไม่ถูกต้อง!"

                        Dim Alert As String = "PDS : " + txtPDS.Text + vbCrLf + "Line No: " + lbNo.Text + vbCrLf + "Alert : " + msgError
                        sendStickerErrorFG(Alert)
                        LOCK()
                        MessageBox.Show(msgError)
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "ERROR", msgError, "FG")
                        txtTAG.Text = Nothing
                        txtTAG.Focus()
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns True on the first TB_CHECK_SEQ row with this tag and fgcheck = 1. With no such row,
    ''' or after a SqlException, the function ends without a Return and yields False, the Boolean
    ''' default.
    ''' </summary>
    Function GetTAG007_FG(ByVal TAG007 As String) As Boolean
        Dim conn As New SqlConnection(GetSQL.ConnectString)
        Try
            conn.Open()
            Dim StrSQL As String = "SELECT * FROM TB_CHECK_SEQ where [tag007-number]=@tag and fgcheck=1"
            Dim cmd As New SqlCommand(StrSQL, conn)
            ' Sends an empty string when the argument is Nothing, so the parameter always carries
            ' a value.
            cmd.Parameters.AddWithValue("@tag", If(TAG007, ""))
            Dim reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                conn.Close()
                Return True
            End While
            conn.Close()
        Catch sqlexc As SqlException
            conn.Close()
            MsgBox(sqlexc.Message)
        End Try
    End Function
    ''' <summary>
    ''' Returns the form to its start state, waiting for a PDS. CurrentRow is reset when the next
    ''' PDS loads.
    ''' </summary>
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        txtPDS.Text = Nothing
        txtEKB.Text = Nothing
        txtTAG.Text = Nothing
        txtEKB.Enabled = False
        txtPDS.Enabled = True
        txtTAG.Enabled = False
        ListView1.Items.Clear()
        lbSeq.Text = Nothing
        lbNo.Text = Nothing
        lbPart.Text = Nothing
        lbSAP.Text = Nothing
        txtPDS.Focus()
    End Sub
    ''' <summary>
    ''' True when TB_CHECK_SEQ already has any row for the PDS, whatever its fgcheck value. The save
    ''' step uses this to choose UPDATE over INSERT. No rows or a SqlException yields False.
    ''' </summary>
    Function CheckPDS(ByVal PDS As String) As Boolean
        Dim conn As New SqlConnection(GetSQL.ConnectString)
        Try
            conn.Open()
            Dim StrSQL As String = "SELECT * FROM TB_CHECK_SEQ WHERE [pds-number]=@pds "
            Dim cmd As New SqlCommand(StrSQL, conn)
            cmd.Parameters.AddWithValue("@pds", If(PDS, ""))
            Dim reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                conn.Close()
                Return True
            End While
            conn.Close()
        Catch sqlexc As SqlException
            conn.Close()
            MsgBox(sqlexc.Message)
        End Try
    End Function
    ''' <summary>
    ''' GROUP BY returns one row per distinct fgcheck value of the PDS, and only the first row read
    ''' decides the result. No rows or a SqlException gives False.
    ''' </summary>
    Function CheckPDS_FG_Status(ByVal PDS As String) As Boolean
        Using conn As New SqlConnection(GetSQL.ConnectString)
            Try
                conn.Open()

                Dim StrSQL As String = "SELECT fgcheck FROM TB_CHECK_SEQ WHERE [pds-number] = @pds group by [pds-number],fgcheck "
                Using cmd As New SqlCommand(StrSQL, conn)
                    cmd.Parameters.AddWithValue("@pds", PDS)
                    Using reader As SqlDataReader = cmd.ExecuteReader()
                        If reader.Read() Then
                            Return CBool(reader.Item("fgcheck").ToString())
                        Else
                            Return False
                        End If
                    End Using
                End Using
            Catch sqlexc As SqlException
                MsgBox(sqlexc.Message)
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' True when the PDS has at least one order line in TB_SCP_ORDER, and False otherwise or after
    ''' a SqlException.
    ''' </summary>
    Function CheckPDS_SCP(ByVal PDS As String) As Boolean
        Dim conn As New SqlConnection(GetSQL.ConnectString)
        Try
            conn.Open()
            Dim StrSQL As String = "SELECT * FROM TB_SCP_ORDER WHERE [pds-number]=@pds "
            Dim cmd As New SqlCommand(StrSQL, conn)
            cmd.Parameters.AddWithValue("@pds", If(PDS, ""))
            Dim reader As SqlDataReader = cmd.ExecuteReader()
            While reader.Read()
                conn.Close()
                Return True
            End While
            conn.Close()
        Catch sqlexc As SqlException
            conn.Close()
            MsgBox(sqlexc.Message)
        End Try
    End Function
    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Application.Exit()
    End Sub

    ''' <summary>
    ''' Goes back to Form1. With lines loaded, it asks first because those scans are saved only
    ''' after the last line. A confirmed exit closes this form, while an empty list only hides it.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        If ListView1.Items.Count > 0 Then
            Dim mess1 = "ข้อมูลยังไม่บันทึก" + vbCrLf + " คุณต้องการออกจากหน้านี้" + vbCrLf + "ใช่หรือไม่?"
            If MsgBox(mess1, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Form1.Show()
                Me.Close()
            End If
        Else
            Form1.Show()
            Me.Hide()
        End If

    End Sub

    ''' <summary>
    ''' Reads the lock flag of the FG Scan menu. A missing row, since ExecuteScalar returns Nothing,
    ''' or a NULL flag counts as unlocked. A SqlException shows its message and also returns False.
    ''' </summary>
    Private Function CheckLOCK() As Boolean
        Using conn As New SqlConnection(GetSQL.ConnectString)
            Try
                conn.Open()
                Dim sqlr = "SELECT IsLocked FROM TB_MENU_LOCK WHERE MenuName='FG Scan'"

                Using command As New SqlCommand(sqlr, conn)
                    Dim value = command.ExecuteScalar
                    If value IsNot Nothing AndAlso Not IsDBNull(value) Then
                        Return Convert.ToBoolean(value)
                    Else
                        Return False
                    End If
                End Using
            Catch sqlexc As SqlException
                MsgBox(sqlexc.Message)
                Return False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' While locked, the three input boxes become read-only and lbLock shows LOCK, which is the
    ''' signal Button1_Click checks. Any other exception is ignored so the timer is always
    ''' restarted.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' The timer waits while CheckLOCK shows an error box, so boxes do not stack up tick by tick.
        Timer1.Stop()
        Try
            If CheckLOCK() Then
                txtPDS.ReadOnly = True
                txtEKB.ReadOnly = True
                txtTAG.ReadOnly = True
                lbLock.Text = "LOCK"
            Else
                txtPDS.ReadOnly = False
                txtEKB.ReadOnly = False
                txtTAG.ReadOnly = False
                lbLock.Text = ""
            End If
        Catch ex As Exception

        End Try
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Acts only while the form shows LOCK. It opens FGLogin and hides this form.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If lbLock.Text = "LOCK" Then
            FGLogin.Show()
            Me.Hide()
        End If
    End Sub
#Region "Function UpdateMenuLock"
    ''' <summary>
    ''' Stores the host name and the first IPv4 address found. When none exists, IPHost keeps its
    ''' earlier value, which is Nothing on the first call and is sent by LOCK as an empty string.
    ''' </summary>
    Private Sub GetIPAddress()
        Dim hostName As String = System.Net.Dns.GetHostName() ' Get the host name of the computer
        Host = hostName
        Dim ipAddresses As System.Net.IPAddress() = System.Net.Dns.GetHostEntry(hostName).AddressList

        For Each ipAddress As System.Net.IPAddress In ipAddresses
            If ipAddress.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                IPHost = ipAddress.ToString()
                Return
            End If
        Next

        MessageBox.Show("No IPv4 address found.")
    End Sub
    ''' <summary>
    ''' Marks the FG Scan menu locked with this machine's host, IP and the server time, and clears
    ''' UserBy. The next Timer1 tick reads the flag and makes the inputs read-only. Each caller runs
    ''' this before showing its error box.
    ''' </summary>
    Private Sub LOCK()
        GetIPAddress()
        Dim SqlCnn = New SqlConnection()
        Dim SqlCmd = New SqlCommand()
        Try
            SqlCnn.ConnectionString = GetSQL.ConnectString
            SqlCnn.Open()
            SqlCmd.Connection = SqlCnn
            SqlCmd.CommandText = "UPDATE TB_MENU_LOCK SET IsLocked=1,UserBy='',HostBy=@host,IPAddress=@ip,LockedTime=GETDATE() WHERE [MenuName]='FG Scan'"
            SqlCmd.Parameters.AddWithValue("@host", If(Host, ""))
            SqlCmd.Parameters.AddWithValue("@ip", If(IPHost, ""))
            SqlCmd.ExecuteNonQuery()
        Catch Ex As Exception
            MessageBox.Show("Error..." & Ex.Message, "Update Records")
        Finally
            SqlCnn.Close()
        End Try
    End Sub
#End Region
End Class
