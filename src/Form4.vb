''' <summary>
''' History screen: lists the TB_CHECK_ACTIVITY_LOG rows of one PDS, newest first. It only reads.
''' </summary>
Public Class Form4
    Private Sub txtPDS_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtPDS.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            ' Trimmed before the check, so spaces alone count as empty. The list is cleared first,
            ' so an empty entry also wipes the previous PDS's rows.
            Dim pds As String = txtPDS.Text.Trim()
            ListView1.Items.Clear()
            If pds = "" Then
                MessageBox.Show("กรุณากรอก PDS Number")
            Else
                Try
                    Using conn As New SqlConnection(GetSQL.ConnectString)
                        conn.Open()
                        ' The column name contains a hyphen and so needs the brackets. The PDS
                        ' goes in as a parameter, not as part of the SQL text.
                        Dim cmd As New SqlCommand("SELECT datesys, department, barcode_type, barcode, message_type, message FROM TB_CHECK_ACTIVITY_LOG WHERE [pds-number] = @pds ORDER BY datesys DESC", conn)
                        cmd.Parameters.AddWithValue("@pds", pds)
                        Using reader As SqlDataReader = cmd.ExecuteReader()
                            While reader.Read()
                                ' Each column is shown as text. A NULL column gives DBNull, whose
                                ' ToString is an empty string, so it shows as a blank cell.
                                Dim li As New ListViewItem(reader.Item("datesys").ToString())
                                li.SubItems.Add(reader.Item("department").ToString())
                                li.SubItems.Add(reader.Item("barcode_type").ToString())
                                li.SubItems.Add(reader.Item("barcode").ToString())
                                li.SubItems.Add(reader.Item("message_type").ToString())
                                li.SubItems.Add(reader.Item("message").ToString())
                                ListView1.Items.Add(li)
                            End While
                        End Using
                    End Using
                    ' Runs only after the reader and connection are closed. A SqlException skips
                    ' it and shows the SQL message instead, and any rows already added stay in the
                    ' list.
                    If ListView1.Items.Count = 0 Then
                        MessageBox.Show("ไม่พบข้อมูลสำหรับ PDS นี้  : " + pds)
                    End If
                Catch ex As SqlException
                    MessageBox.Show(ex.Message)
                End Try
            End If
            ' Marks Enter handled whether or not a search ran, so the text box does not process
            ' the key itself.
            e.Handled = True
        End If
    End Sub

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        Form1.Show()
        ' Hides rather than closes, so the form and its list remain for the next Show.
        Me.Hide()
    End Sub

    Private Sub MenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem2.Click
        Application.Exit()
    End Sub
End Class
