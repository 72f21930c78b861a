''' <summary>
''' Unlocks the DV station: the DV twin of FGLogin. A TB_MASTER_USER user of userlevel 'DV' clears
''' the 'DV Scan' lock row and Form5 comes back.
''' </summary>
Public Class DVLogin

    ''' <summary>
    ''' Machine name and IPv4 address written into the lock row. Both stay Nothing until
    ''' GetIPAddress runs, which is why the parameters fall back to an empty string with If(...,
    ''' "").
    ''' </summary>
    Private Host As String
    Private IPHost As String

    ''' <summary>
    ''' Takes the first IPv4 entry of this machine's DNS host entry and stops there. With none,
    ''' IPHost keeps its earlier value (Nothing on the first call) and only a message appears, so
    ''' the unlock in Button1_Click still goes ahead.
    ''' </summary>
    Private Sub GetIPAddress()
        Dim strHostName As String = System.Net.Dns.GetHostName()
        Host = strHostName

        For Each ip As System.Net.IPAddress In System.Net.Dns.GetHostEntry(strHostName).AddressList
            If ip.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                IPHost = ip.ToString()
                Return
            End If
        Next

        MessageBox.Show("No IPv4 address found.")
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If CheckUSER(TextBox1.Text, TextBox2.Text) Then
            Call GetIPAddress()
            Dim conn As SqlConnection = New SqlConnection
            Dim cmdsql As SqlCommand = New SqlCommand
            Try
                conn.ConnectionString = GetSQL.ConnectString
                conn.Open()
                cmdsql.Connection = conn
                ' Clears the lock of the row named 'DV Scan' and stamps who unlocked it, from
                ' which machine and when. UserBy is the name that has just passed CheckUSER.
                cmdsql.CommandText = "UPDATE TB_MENU_LOCK SET IsLocked=0,UserBy=@UserBy,HostBy=@HostBy,IPAddress=@IPAddress,LockedTime=GETDATE() WHERE [MenuName]='DV Scan'"
                cmdsql.Parameters.Add(New SqlParameter("@UserBy", TextBox1.Text))
                cmdsql.Parameters.Add(New SqlParameter("@HostBy", If(Host, "")))
                cmdsql.Parameters.Add(New SqlParameter("@IPAddress", If(IPHost, "")))
                cmdsql.ExecuteNonQuery()
                ' Only an unlock that was written is announced and leaves this screen.
                Call sendStickerUnlockDV(" User : " & TextBox1.Text & " ทำการปลดล๊อคเรียบร้อย")
                Form5.Show()
                TextBox1.Text = Nothing
                TextBox2.Text = Nothing
                Me.Hide()
            Catch ex As Exception
                ' An exception from Open, the update, the alert call or Form5.Show lands here and
                ' skips the remaining Try lines. The user therefore stays on this form with the
                ' name and password still entered, while Finally closes the connection.
                MessageBox.Show("Error..." + ex.Message, "Update Records")
            Finally
                conn.Close()
            End Try

        Else
            MsgBox("User หรือ Pass ไม่ถูกต้อง")
        End If
    End Sub
    Function CheckUSER(ByVal username As String, ByVal password As String) As Boolean
        Using objConnection As SqlConnection = New SqlConnection(GetSQL.ConnectString)
            Try
                objConnection.Open()
                ' The userlevel='DV' filter means a valid user of any other level, FG included, is
                ' refused exactly like a wrong password.
                Using objCommand As New SqlCommand("SELECT * FROM TB_MASTER_USER WHERE username=@username and password=@password and userlevel='DV'", objConnection)
                    objCommand.Parameters.Add(New SqlParameter("@username", If(username, "")))
                    objCommand.Parameters.Add(New SqlParameter("@password", If(password, "")))
                    ' ExecuteScalar gives the first column of the first matching row, or Nothing
                    ' when no row matches. That column's value is what Convert.ToBoolean turns
                    ' into the answer; Nothing and DBNull both end in False.
                    Dim result = objCommand.ExecuteScalar()

                    If Not result Is Nothing AndAlso Not IsDBNull(result) Then
                        Return Convert.ToBoolean(result)
                    End If
                End Using

            Catch objException As SqlClient.SqlException
                ' Only SqlException is caught. After it the message shows and the function falls
                ' through to False, so the caller also shows the wrong-credentials message.
                MsgBox(objException.Message)
            End Try
        End Using
        Return False
    End Function

    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        ' Cancel path: clears both fields and returns to Form5 without writing TB_MENU_LOCK.
        TextBox1.Text = Nothing
        TextBox2.Text = Nothing
        Me.Hide()
        Form5.Show()
    End Sub

    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Enter in the user box moves to the password box only when something was typed. The key
        ' itself is not marked handled.
        If e.KeyChar = ChrW(Keys.Enter) AndAlso TextBox1.Text <> "" Then
            TextBox2.Focus()
        End If
    End Sub

    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) AndAlso TextBox2.Text <> "" Then
            ' Enter in the password box only focuses Button1; the user still has to press it to
            ' log in.
            Button1.Focus()
        End If
    End Sub
End Class
