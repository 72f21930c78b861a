' Runs a three-step scan check for a PDS order. A PDS number is checked against TB_SCP_ORDER and
' TB_CHECK_SEQ, its order lines are loaded into ListView1, and then, row by row, an E-KB scan must
' match the part number and a TAG scan must match the SAP material. CurrentRow and the labels
' lbNo, lbSeq, lbPart and lbSAP carry the current row between the key handlers, and turning text
' boxes on and off forces the order PDS, EKB, TAG. When the last row passes, the rows are written
' to TB_CHECK_SEQ with dvcheck set and the form resets. Every step is logged through
' GetSQL.CmdExecute, and a timer polls TB_MENU_LOCK to make the inputs read-only.
Imports System
Imports System.ComponentModel
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Net

Public Class Form3
    ''' <summary>
    ''' The connection string is read when the form is constructed. conn is the one shared
    ''' connection, and only txtPDS_KeyPress uses it; it opens conn and closes it in its Finally
    ''' block. Every other method opens its own connection.
    ''' </summary>
    Dim connString As String = GetSQL.ConnectString
    Dim conn As SqlConnection = New SqlConnection(connString)
    ''' <summary>
    ''' Rows takes the item count after a PDS is loaded. CurrentRow is the index of the ListView row
    ''' being scanned: it is set to 0 on load and rises by one after each accepted TAG.
    ''' </summary>
    Dim Rows As Integer
    Dim CurrentRow As Integer
    ''' <summary>
    ''' Both are filled by GetIPAddress and read by LOCK.
    ''' </summary>
    Dim IPHost As String
    Dim Host As String

    Private Sub Form3_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Details view with full-row select, so the eight subitem columns of each scanned row are
        ' visible.
        ListView1.View = View.Details
        ListView1.FullRowSelect = True

        ' EKB and TAG start disabled, so a PDS has to be accepted before any scan.
        txtEKB.Enabled = False
        txtTAG.Enabled = False
    End Sub

    Private Sub Form3_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        ' When an owner is set, closing this form shows that owner again.
        If Not Owner Is Nothing Then Owner.Show()
    End Sub

    ''' <summary>
    ''' Returns one PartInfo for each TB_SCP_ORDER row that matches both the PDS and the line
    ''' number. The LEFT JOIN keeps parts that have no master material. Callers copy the items into
    ''' labels one after another, so when a line has several rows the labels show the last one.
    ''' </summary>
    Public Function GetPartList(ByVal PDS As String, ByVal LineNo As Integer) As List(Of PartInfo)
        Dim partList As New List(Of PartInfo)

        Using sqlconn As New SqlConnection(GetSQL.ConnectString)
            Dim sqlstr As String
            sqlstr = "SELECT A.[part-no], A.[sequence],B.material FROM TB_SCP_ORDER  A LEFT JOIN TB_MASTER_MATERIAL B ON A.[part-no]=B.customer_material WHERE A.[pds-number] = @pds AND A.[line-no]=@line"
            Dim sqlcomm As New SqlCommand(sqlstr, sqlconn)
            sqlcomm.Parameters.AddWithValue("@pds", PDS)
            sqlcomm.Parameters.AddWithValue("@line", LineNo)
            sqlconn.Open()
            Dim dr As SqlDataReader = sqlcomm.ExecuteReader()

            Dim xPartInfo As PartInfo
            While dr.Read
                xPartInfo = New PartInfo
                xPartInfo.xPartNo = dr("part-no").ToString
                xPartInfo.xSequence = dr("sequence").ToString
                ' A NULL material from the LEFT JOIN comes back as DBNull, whose ToString is an
                ' empty string, so xSAP is then "".
                xPartInfo.xSAP = dr("material").ToString
                partList.Add(xPartInfo)
            End While
            dr.Close()
            sqlconn.Close()
        End Using
        Return partList
    End Function

    Private Sub txtEKB_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtEKB.KeyPress
        Dim Ekb_New As String
        ' Only Enter triggers the check; other keys go into the box as typed.
        If e.KeyChar = ChrW(Keys.Enter) Then
            If txtEKB.Text <> "" Then
                ' The expected E-KB is the current part number without dashes. For example, lbPart
                ' "12-345-67" gives "1234567", and only a scan of exactly "1234567" passes.
                Ekb_New = lbPart.Text.Replace("-", "")
                If txtEKB.Text = Ekb_New Then
                    Dim ss As String
                    ss = "EBK :" & txtEKB.Text & " ถูกต้อง!"
                    ' A match is logged as OK, EKB is locked and TAG is opened, so the TAG for
                    ' this same row is scanned next.
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "EKB", txtEKB.Text, "OK", ss, "DV")
                    txtEKB.Enabled = False
                    txtTAG.Enabled = True
                    txtTAG.Focus()
                Else
                    Dim dx As String
                    dx = "E-KB : " & txtEKB.Text & " ไม่ถูกต้อง"
                    ' A mismatch is logged and the box is emptied for a rescan. TAG stays
                    ' disabled.
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "EKB", txtEKB.Text, "ERROR", dx, "DV")
                    MsgBox(dx)
                    txtEKB.Text = ""
                    txtEKB.Focus()
                End If
            End If
            ' Marking Enter as handled stops the Enter character from reaching the text box.
            e.Handled = True
        End If

    End Sub

    ' Check PDS in Database
    Private Sub txtPDS_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPDS.KeyPress
        Dim pds As String
        Dim d_cmd As SqlCommand
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' The trimmed value feeds only the empty test and the list query. The check functions
            ' and the log calls receive txtPDS.Text as typed.
            pds = txtPDS.Text.Trim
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
                ' This shared connection serves only the list reader below. The Check functions
                ' open their own connections.
                conn.Open()
                ' Gates in order: the PDS must exist in TB_SCP_ORDER, its fgcheck must read True,
                ' and its dvcheck must not. CheckPDS_FG_Status returns False when TB_CHECK_SEQ has
                ' no row for the PDS, so such a PDS is refused at the FG step.
                If (CheckPDS_SCP(txtPDS.Text) = True) Then
                    If (CheckPDS_FG_Status(txtPDS.Text) = False) Then
                        Dim x As String
                        x = "PDS : " & txtPDS.Text & " ยังไม่ได้ผ่านการตรวจสอบจาก FG"
                        MessageBox.Show(x)
                        txtEKB.Text = Nothing
                        txtTAG.Text = Nothing
                        txtEKB.Enabled = False
                        txtTAG.Enabled = False
                        ListView1.Items.Clear()
                        txtPDS.Text = Nothing
                        Exit Sub
                    End If

                    ' A PDS already DV-checked is logged and the list is cleared. The PDS box
                    ' stays enabled for another number.
                    If (CheckPDS_DV_Status(txtPDS.Text) = True) Then
                        Dim xy As String
                        xy = "PDS No.: " & txtPDS.Text & vbNewLine & " ถูกตรวจสอบแล้ว"
                        MessageBox.Show(xy)
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "OK", xy, "DV")
                        ListView1.Items.Clear()
                        Exit Sub
                    Else
                        Dim dvchk As String
                        dvchk = "PDS No.: " & txtPDS.Text & " ถูกต้อง"
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "OK", dvchk, "DV")
                        ' Loads every line of the PDS. The query has no ORDER BY, so CurrentRow
                        ' walks the rows in the order the server returns them.
                        d_cmd = New SqlCommand("SELECT A.[line-no], A.[part-no], B.material,A.[kanban-no], A.sequence FROM TB_SCP_ORDER A LEFT JOIN TB_MASTER_MATERIAL B ON A.[part-no]=B.customer_material WHERE A.[pds-number] = @pds", conn)
                        d_cmd.Parameters.AddWithValue("@pds", pds)

                        Dim dr As SqlDataReader = d_cmd.ExecuteReader()
                        ListView1.Items.Clear()
                        While dr.Read
                            ' Column layout used by the TAG handler: 0 line-no, 1 part-no, 2
                            ' sequence, 3 kanban-no, 4 pass flag ("0" until it becomes "True"), 5
                            ' material, 6 TAG scanned, 7 E-KB scanned.
                            Dim item As New ListViewItem(dr("line-no").ToString)
                            item.SubItems.Add(dr("part-no").ToString)
                            item.SubItems.Add(dr("sequence").ToString)
                            item.SubItems.Add(dr("kanban-no").ToString)
                            item.SubItems.Add("0")
                            item.SubItems.Add(dr("material").ToString)
                            item.SubItems.Add("")
                            item.SubItems.Add("")
                            ListView1.Items.Add(item)
                        End While
                        dr.Close()
                        Rows = ListView1.Items.Count
                        If (ListView1.Items.Count > 0) Then
                            ' The first row's line number becomes the current line, matching
                            ' CurrentRow = 0 below.
                            lbNo.Text = ListView1.Items(0).Text
                        End If
                        Dim partList As List(Of PartInfo)
                        ' lbNo.Text is passed to an Integer parameter, so the line-no text is
                        ' converted to a number here.
                        partList = GetPartList(txtPDS.Text, lbNo.Text)
                        For Each partinfo As PartInfo In partList
                            lbSeq.Text = partinfo.xSequence
                            lbPart.Text = partinfo.xPartNo
                            lbSAP.Text = partinfo.xSAP
                        Next
                        CurrentRow = 0

                        ' The PDS box stays locked until the whole PDS is saved or Clear is
                        ' pressed.
                        txtPDS.Enabled = False
                        txtEKB.Enabled = True
                        txtEKB.Focus()
                        Exit Sub
                    End If
                Else
                    Dim dx As String
                    dx = "ไม่พบข้อมูลสำหรับ PDS นี้  : " & txtPDS.Text
                    MessageBox.Show(dx)
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "ERROR", dx, "DV")
                    txtEKB.Text = Nothing
                    txtTAG.Text = Nothing
                    txtEKB.Enabled = False
                    txtTAG.Enabled = False
                    ListView1.Items.Clear()
                    txtPDS.Text = Nothing
                    Exit Sub
                End If
            Catch ex As Exception
                Dim dx As String
                dx = "เกิดข้อผิดพลาด  : " & ex.Message
                MessageBox.Show(dx)
                GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "ERROR", dx, "DV")
                Exit Sub
            Finally
                ' Finally also runs on every Exit Sub inside the Try, so the shared connection is
                ' closed on each path.
                conn.Close()
            End Try

        End If
    End Sub

    ' Check EKB and TAG Key Press 
    Private Sub txtTAG_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtTAG.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If txtTAG.Text <> "" Then
                ' First duplicate test: a TAG already stored with dvcheck=1 in TB_CHECK_SEQ is
                ' refused.
                If GetTAG007_DV(txtTAG.Text) = True Then
                    Dim xx As String
                    xx = "TAG : " & txtTAG.Text & " ซ้ำ ในระบบ!"
                    MessageBox.Show(xx)
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "ERROR", xx, "DV")
                    txtTAG.Text = Nothing
                    txtTAG.Focus()
                    Exit Sub
                End If

                'Check TAG Duplicate in Listview
                Dim row As Integer
                Dim TAG_No As String
                ' Second duplicate test, against column 6 of the rows accepted in this session.
                ' Rows not yet scanned hold "", so they cannot match a non-empty TAG.
                For row = 0 To ListView1.Items.Count - 1
                    TAG_No = ListView1.Items(row).SubItems.Item(6).Text
                    If TAG_No = txtTAG.Text Then
                        Dim xx As String
                        xx = "TAG : " & txtTAG.Text & " ซ้ำ ในตาราง!"
                        MessageBox.Show(xx)
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "ERROR", xx, "DV")
                        txtTAG.Text = Nothing
                        txtTAG.Focus()
                        Exit Sub
                    End If
                Next row

                Dim ArrSplit() As String
                Dim SAP As String

                ' A TAG must have exactly three "$"-separated fields: material, sequence and PO,
                ' for example "M100$2$50". Only the first field is compared, against the current
                ' row's SAP material.
                ArrSplit = txtTAG.Text.Split("$")
                ' For example, "M100$2" splits into two fields and "M100$2$50$9" into four, and
                ' both are refused. The TAG text stays in the box.
                If ArrSplit.Length <> 3 Then
                    Dim dx As String
                    dx = "TAG : " & txtTAG.Text & " Format ไม่ถูกต้อง!"
                    MessageBox.Show(dx)
                    GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "ERROR", dx, "DV")
                    Exit Sub
                End If
                If ArrSplit.Length = 3 Then
                    SAP = ArrSplit(0)

                    ' Only the material field decides. The sequence and PO fields are not compared
                    ' with the row.
                    If SAP = lbSAP.Text Then
                        Dim ss As String
                        ss = "TAG : " & txtTAG.Text & " ถูกต้อง!"
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "OK", ss, "DV")
                        ' Marks the current row as passed and records the TAG and E-KB. txtEKB
                        ' still holds the accepted scan here, so it has to be copied before it is
                        ' cleared below.
                        ListView1.Items.Item(CurrentRow).SubItems.Item(4).Text = "True"
                        ListView1.Items.Item(CurrentRow).SubItems.Item(6).Text = txtTAG.Text
                        ListView1.Items.Item(CurrentRow).SubItems.Item(7).Text = txtEKB.Text
                        ' Hands control back to EKB for the next row.
                        txtEKB.Enabled = True
                        txtEKB.Text = Nothing
                        txtTAG.Text = Nothing
                        txtTAG.Enabled = False

                        txtEKB.Focus()
                        ' The save runs only after the last row. For example, with 3 items the TAG
                        ' accepted at CurrentRow 2 triggers it, and at rows 0 and 1 the Else
                        ' branch advances.
                        If CurrentRow = ListView1.Items.Count - 1 Then
                            Dim itr As Integer
                            Dim line1 As String, kbn1 As String, ekb1 As String, seq1 As String, tag As String
                            'Check PDS 
                            If CheckPDS(txtPDS.Text) = True Then
                                'Insert Check
                                If CheckPDS_DV_Status(txtPDS.Text) = False Then
                                    ' When the PDS already has TB_CHECK_SEQ rows that are not
                                    ' DV-checked, the UPDATE sets dvcheck for all of that PDS's
                                    ' rows at once. It opens a fresh connection on each pass. An
                                    ' error shows a box and leaves before the success log and the
                                    ' reset.
                                    For itr = 0 To ListView1.Items.Count - 1
                                        Dim myconn As SqlConnection = New SqlConnection()
                                        Dim mycmd As SqlCommand = New SqlCommand()
                                        Try
                                            myconn.ConnectionString = GetSQL.ConnectString
                                            myconn.Open()
                                            mycmd.Connection = myconn
                                            mycmd.CommandText = "UPDATE TB_CHECK_SEQ SET dvcheck=1,[dvcheck-date]=GETDATE() WHERE [pds-number]=@pds"
                                            mycmd.Parameters.AddWithValue("@pds", txtPDS.Text)
                                            mycmd.ExecuteNonQuery()
                                        Catch ex As Exception
                                            MessageBox.Show("Error..." & ex.Message, "Insert Records")
                                            Exit Sub
                                        Finally
                                            myconn.Close()
                                        End Try
                                    Next
                                End If
                            Else
                                ' With no TB_CHECK_SEQ row for the PDS, one row per list item is
                                ' inserted with dvcheck=1, in one transaction on one connection:
                                ' when an insert fails, closing the connection rolls the others
                                ' back.
                                Dim myconn As SqlConnection = New SqlConnection()
                                Try
                                    myconn.ConnectionString = GetSQL.ConnectString
                                    myconn.Open()
                                    Dim mytran As SqlTransaction = myconn.BeginTransaction()
                                    For itr = 0 To ListView1.Items.Count - 1
                                        ' Reads the stored values from the columns filled at load
                                        ' time (0, 2, 3) and at TAG acceptance (6, 7).
                                        line1 = ListView1.Items(itr).SubItems(0).Text
                                        seq1 = ListView1.Items(itr).SubItems(2).Text
                                        kbn1 = ListView1.Items(itr).SubItems(3).Text
                                        tag = ListView1.Items(itr).SubItems(6).Text
                                        ekb1 = ListView1.Items(itr).SubItems(7).Text

                                        Dim mycmd As SqlCommand = New SqlCommand()
                                        mycmd.Connection = myconn
                                        mycmd.Transaction = mytran
                                        mycmd.CommandText = "INSERT INTO TB_CHECK_SEQ([pds-number],[line-no],[ekb-number],[part-code],[tag007-number],sequence,dvcheck,[dvcheck-date])" & _
                                    "VALUES(@pds,@line,@ekb,@part,@tag,@seq,1,GETDATE())"
                                        mycmd.Parameters.AddWithValue("@pds", txtPDS.Text)
                                        mycmd.Parameters.AddWithValue("@line", line1)
                                        mycmd.Parameters.AddWithValue("@ekb", ekb1)
                                        ' @part receives the kanban-no column (3), not the part-no
                                        ' column (1).
                                        mycmd.Parameters.AddWithValue("@part", kbn1)
                                        mycmd.Parameters.AddWithValue("@tag", tag)
                                        mycmd.Parameters.AddWithValue("@seq", seq1)
                                        mycmd.ExecuteNonQuery()
                                    Next
                                    ' Commit runs only after every insert succeeds. An exception
                                    ' skips it, and the Finally close discards the open
                                    ' transaction.
                                    mytran.Commit()
                                Catch ex As Exception
                                    MessageBox.Show("Error..." & ex.Message, "Insert Records")
                                    Exit Sub
                                Finally
                                    myconn.Close()
                                End Try
                            End If
                            ' Reached after the update, after the inserts, or when the PDS is
                            ' already DV-checked and nothing is written. It logs success and
                            ' returns the form to its starting state.
                            Dim dx As String
                            dx = "PDS : " & txtPDS.Text & " ตรวจสอบและบันทึกลงฐานข้อมูลสำเร็จ!!"
                            GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "PDS", txtPDS.Text, "OK", dx, "DV")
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
                        Else
                            ' Moves to the next row. For example, from CurrentRow 0 to 1, whose
                            ' line-no is read from column 0 and loaded into the labels.
                            CurrentRow = CurrentRow + 1
                            Dim NewLineNo As Integer
                            ' The line-no text is converted to Integer on assignment.
                            NewLineNo = ListView1.Items(CurrentRow).SubItems(0).Text
                            lbNo.Text = NewLineNo
                            Dim partList As List(Of PartInfo)
                            partList = GetPartList(txtPDS.Text, NewLineNo)
                            For Each partinfo As PartInfo In partList
                                lbSeq.Text = partinfo.xSequence
                                lbPart.Text = partinfo.xPartNo
                                lbSAP.Text = partinfo.xSAP
                            Next
                        End If
                    Else
                        ' A wrong material is logged and only the TAG box is cleared. The row is
                        ' still unpassed, and EKB stays disabled, so the next step is a new TAG
                        ' for the same row.
                        Dim ss As String
                        ss = "Part ใน TAG : " & txtTAG.Text & " ไม่ถูกต้อง!"
                        MessageBox.Show(ss)
                        GetSQL.CmdExecute(txtPDS.Text, lbNo.Text, lbSeq.Text, "TAG", txtTAG.Text, "ERROR", ss, "DV")
                        txtTAG.Text = Nothing
                        txtTAG.Focus()
                        Exit Sub
                    End If
                End If
            End If
        End If
    End Sub

    'Check D Scan TAG
    Public Function GetTAG007_DV(ByVal TAG007 As String) As Boolean
        ' Returns True only when a TB_CHECK_SEQ row with this TAG and dvcheck=1 exists. With no
        ' row, or after a SqlException that is shown in a box, execution reaches End Function, and
        ' the Boolean default False is returned.
        Dim cn As New SqlConnection(GetSQL.ConnectString)

        Try
            cn.Open()
            Dim sqlstr As String = "SELECT * FROM TB_CHECK_SEQ where [tag007-number]=@tag and dvcheck=1"
            Dim ComSelect As New SqlCommand(sqlstr, cn)
            ' A Nothing TAG is sent as an empty string.
            ComSelect.Parameters.AddWithValue("@tag", If(TAG007, ""))
            Dim rsdb As SqlDataReader = ComSelect.ExecuteReader
            If rsdb.Read Then
                cn.Close()
                Return True
            End If
            cn.Close()
        Catch ex As SqlException
            cn.Close()
            MsgBox(ex.Message)
        End Try
    End Function

    ' Click Button Clear
    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        ' Restores the starting state with only PDS enabled. CurrentRow and Rows are not reset
        ' here; the next PDS load overwrites them.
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

    '******Check PDS in Database*******
    Public Function CheckPDS(ByVal PDS As String) As Boolean

        ' True when TB_CHECK_SEQ has any row for the PDS, whatever its dvcheck. At the end of a
        ' scan this chooses UPDATE over INSERT. No row or a SqlException reaches End Function and
        ' gives False.
        Dim cn As New SqlConnection(GetSQL.ConnectString)

        Try
            cn.Open()
            Dim sqlstr As String = "SELECT * FROM TB_CHECK_SEQ WHERE [pds-number]=@pds "
            Dim ComSelect As New SqlCommand(sqlstr, cn)
            ComSelect.Parameters.AddWithValue("@pds", If(PDS, ""))
            Dim rsdb As SqlDataReader = ComSelect.ExecuteReader
            If rsdb.Read Then
                cn.Close()
                Return True
            End If
            cn.Close()
        Catch ex As SqlException
            cn.Close()
            MsgBox(ex.Message)
        End Try
    End Function
    ''' <summary>
    ''' Reads dvcheck as text and converts it to Boolean on return. No row gives False. When rows of
    ''' one PDS differ in dvcheck, the ORDER BY puts the unchecked group first, and it decides.
    ''' </summary>
    Public Function CheckPDS_DV_Status(ByVal PDS As String) As Boolean

        Using cn As New SqlConnection(GetSQL.ConnectString)
            Try
                cn.Open()
                Dim sqlstr As String = "SELECT dvcheck FROM TB_CHECK_SEQ WHERE [pds-number] = @pds group by [pds-number],dvcheck ORDER BY dvcheck"
                Using scmd As New SqlCommand(sqlstr, cn)
                    scmd.Parameters.AddWithValue("@pds", PDS)
                    ' The Using blocks close the reader and the connection even though Return
                    ' leaves from inside them.
                    Using dr As SqlDataReader = scmd.ExecuteReader
                        If dr.Read Then
                            ' The text is converted to Boolean for the return type. A bit column
                            ' reads as "True" or "False".
                            Return dr("dvcheck").ToString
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
    ''' Same rule as CheckPDS_DV_Status, applied to fgcheck, but without the ORDER BY.
    ''' </summary>
    Public Function CheckPDS_FG_Status(ByVal PDS As String) As Boolean

        Using cn As New SqlConnection(GetSQL.ConnectString)
            Try
                cn.Open()
                Dim sqlstr As String = "SELECT fgcheck FROM TB_CHECK_SEQ WHERE [pds-number] = @pds group by [pds-number],fgcheck "
                Using scmd As New SqlCommand(sqlstr, cn)
                    scmd.Parameters.AddWithValue("@pds", PDS)
                    Using dr As SqlDataReader = scmd.ExecuteReader
                        If dr.Read Then
                            Return dr("fgcheck").ToString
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
    ''' True when TB_SCP_ORDER has any row for the PDS. This is the first gate in txtPDS_KeyPress,
    ''' and False also comes from no row or a caught SqlException.
    ''' </summary>
    Public Function CheckPDS_SCP(ByVal PDS As String) As Boolean

        Dim cn As New SqlConnection(GetSQL.ConnectString)

        Try
            cn.Open()
            Dim sqlstr As String = "SELECT * FROM TB_SCP_ORDER WHERE [pds-number]=@pds "
            Dim ComSelect As New SqlCommand(sqlstr, cn)
            ComSelect.Parameters.AddWithValue("@pds", If(PDS, ""))
            Dim rsdb As SqlDataReader = ComSelect.ExecuteReader
            If rsdb.Read Then
                cn.Close()
                Return True
            End If
            cn.Close()
        Catch ex As SqlException
            cn.Close()
            MsgBox(ex.Message)
        End Try
    End Function

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        ' Ends the whole application, not just this form.
        Application.Exit()
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' A non-empty list means a PDS scan is in progress and not yet saved, so leaving asks for
        ' confirmation. Yes closes the form, and the Closed handler then also shows the owner, if
        ' there is one.
        If ListView1.Items.Count > 0 Then
            Dim result = MsgBox("ข้อมูลยังไม่บันทึก" & vbNewLine & " คุณต้องการออกจากหน้านี้" & vbNewLine & "ใช่หรือไม่?", MsgBoxStyle.YesNo)
            If result = MsgBoxResult.Yes Then
                Form1.Show()
                Me.Close()
            End If
        Else
            Form1.Show()
            Me.Hide()
        End If
    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' lbLock is set to "LOCK" by the timer, so this path opens DVLogin only while TB_MENU_LOCK
        ' reads locked.
        If lbLock.Text = "LOCK" Then
            DVLogin.Show()
            Me.Hide()
        End If
    End Sub

    ''' <summary>
    ''' Stores the host name and the first IPv4 address of that host. If none is found, a message is
    ''' shown and IPHost keeps its previous value.
    ''' </summary>
    Private Sub GetIPAddress()
        ' Array for containing IP address collection 
        Dim strHostName As String = Dns.GetHostName
        Host = strHostName
        Dim ipAddresses() As IPAddress = Dns.GetHostEntry(strHostName).AddressList
        For Each ip As IPAddress In ipAddresses
            If ip.AddressFamily = Net.Sockets.AddressFamily.InterNetwork Then
                IPHost = ip.ToString
                Exit Sub
            End If
        Next
        MessageBox.Show("No IPv4 address found.")

    End Sub
    ''' <summary>
    ''' Marks the 'DV Scan' menu row as locked and records this host and IP. CheckLOCK reads that
    ''' IsLocked flag, so on the next tick the timer makes the inputs read-only. A Nothing host or
    ''' IP is written as an empty string.
    ''' </summary>
    Private Sub LOCK()
        GetIPAddress()
        Dim myconn As SqlConnection = New SqlConnection()
        Dim mycmd As SqlCommand = New SqlCommand()
        Try
            myconn.ConnectionString = GetSQL.ConnectString

            myconn.Open()
            mycmd.Connection = myconn
            mycmd.CommandText = "UPDATE TB_MENU_LOCK SET IsLocked=1,UserBy=''," & "HostBy=@host,IPAddress=@ip,LockedTime=GETDATE()" & _
                    " WHERE [MenuName]='DV Scan'"
            mycmd.Parameters.AddWithValue("@host", If(Host, ""))
            mycmd.Parameters.AddWithValue("@ip", If(IPHost, ""))
            mycmd.ExecuteNonQuery()


        Catch ex As Exception
            MessageBox.Show("Error..." & ex.Message, "Update Records")
        Finally
            myconn.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Reads the IsLocked flag of the 'DV Scan' row. No row (ExecuteScalar gives Nothing), NULL
    ''' (DBNull) or a SqlException all give False. For example, a stored 1 converts to True and 0 to
    ''' False.
    ''' </summary>
    Private Function CheckLOCK() As Boolean
        Using conn As New SqlClient.SqlConnection(GetSQL.ConnectString)
            Try
                conn.Open()
                Dim sqlstr As String = "SELECT IsLocked FROM TB_MENU_LOCK WHERE MenuName='DV Scan'"
                Using ComSelect As New SqlClient.SqlCommand(sqlstr, conn)
                    Dim result = ComSelect.ExecuteScalar
                    If (result IsNot Nothing AndAlso Not IsDBNull(result)) Then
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
            ' ReadOnly is toggled instead of Enabled, so the PDS, EKB, TAG step state is kept and
            ' resumes when the lock clears. The "LOCK" label is what Button1 checks.
            If CheckLOCK() = True Then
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
        ' Restarted on every path, because the empty Catch swallows any exception from the check.
        Timer1.Start()
    End Sub
End Class
