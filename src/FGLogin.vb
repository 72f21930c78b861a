Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Common
Imports System.Net
Imports System.Net.Sockets

Public Class FGLogin

    Private Sub FGLogin_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
    ''' <summary>
    ''' Host name cached by GetIPAddress and read by Button1_Click as the HostBy value. An empty
    ''' string is sent while it is still Nothing.
    ''' </summary>
    Private Host As String
    Private IPHost As String

    Private Sub GetIPAddress()
        Dim strHostName As String
        Dim strIPAddress As String

        ' Get the local computer host name.
        strHostName = System.Net.Dns.GetHostName()
        Host = strHostName

        ' Get the IP address for the host computer.
        Dim hostEntry As IPHostEntry = System.Net.Dns.GetHostEntry(strHostName)

        For Each ip As IPAddress In hostEntry.AddressList
            If ip.AddressFamily = AddressFamily.InterNetwork Then
                ' We found it.
                strIPAddress = ip.ToString()
                IPHost = strIPAddress
                Exit For
            End If
        Next

        ' strIPAddress is only assigned inside the loop, so Nothing here means the list held no
        ' IPv4 entry. The user is told, but the sub still returns normally.
        If strIPAddress Is Nothing Then
            MessageBox.Show("No IPv4 address found.")
        End If


    End Sub
    ''' <summary>
    ''' Credentials are checked first. Only after they pass is the 'FG Scan' row of TB_MENU_LOCK
    ''' rewritten with IsLocked=0, the user, host, IP and the server's current time.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        If CheckUSER(TextBox1.Text, TextBox2.Text) Then
            Call GetIPAddress()
            Dim conn As SqlConnection = New SqlConnection
            Dim cmdsql As SqlCommand = New SqlCommand
            Try
                conn.ConnectionString = GetSQL.ConnectString
                conn.Open()
                cmdsql.Connection = conn
                cmdsql.CommandText = "UPDATE TB_MENU_LOCK SET IsLocked=0,UserBy=@UserBy,HostBy=@HostBy,IPAddress=@IPAddress,LockedTime=GETDATE() WHERE [MenuName]='FG Scan'"
                cmdsql.Parameters.Add(New SqlParameter("@UserBy", TextBox1.Text))
                ' If(..., "") turns an unset field into an empty string, because a parameter whose
                ' value is Nothing counts as not supplied and the command fails.
                cmdsql.Parameters.Add(New SqlParameter("@HostBy", If(Host, "")))
                cmdsql.Parameters.Add(New SqlParameter("@IPAddress", If(IPHost, "")))
                cmdsql.ExecuteNonQuery()
                ' Only an unlock that was written is announced and leaves this screen.
                Call sendStickerUnlockFG(" User : " & TextBox1.Text & " ทำการปลดล๊อคเรียบร้อย")
                Form2.Show()
                TextBox1.Text = Nothing
                TextBox2.Text = Nothing
                Me.Hide()
            Catch ex As Exception
                MessageBox.Show("Error..." + ex.Message, "Update Records")
            Finally
                ' Runs on success and failure alike, so the connection is released even when the
                ' update or the form switch after it throws.
                conn.Close()
            End Try

        Else
            MsgBox("User หรือ Pass ไม่ถูกต้อง")
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when a matching row exists and its first column converts to True.
    ''' ExecuteScalar reads just that one cell, and no matching row gives Nothing, which maps to
    ''' False. Username, password and the fixed 'FG' level must all match.
    ''' </summary>
    Function CheckUSER(ByVal username As String, ByVal password As String) As Boolean
        Dim strSQLstring As String
        Dim objCommand As SqlCommand

        Using objConnection As SqlConnection = New SqlConnection(GetSQL.ConnectString)
            Try
                objConnection.Open()
                strSQLstring = "SELECT * FROM TB_MASTER_USER WHERE username=@username and password=@password and userlevel='FG'"
                objCommand = New SqlCommand(strSQLstring, objConnection)
                Using (objCommand)
                    objCommand.Parameters.Add(New SqlParameter("@username", If(username, "")))
                    objCommand.Parameters.Add(New SqlParameter("@password", If(password, "")))
                    Dim result = objCommand.ExecuteScalar()

                    If Not result Is Nothing AndAlso Not IsDBNull(result) Then
                        CheckUSER = Convert.ToBoolean(result)
                    Else
                        CheckUSER = False
                    End If
                End Using

            Catch objException As SqlClient.SqlException
                MsgBox(objException.Message)
                CheckUSER = False
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Leaves without logging in. Both boxes are cleared so typed credentials do not stay on the
    ''' hidden form, then Form2 is shown.
    ''' </summary>
    Private Sub MenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem1.Click
        TextBox1.Text = Nothing
        TextBox2.Text = Nothing
        Me.Hide()
        Form2.Show()
    End Sub

    ''' <summary>
    ''' Enter moves focus to the password box only when a username has been typed. With an empty
    ''' box, focus stays put.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If TextBox1.Text <> "" Then
                TextBox2.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Enter on a non-empty password moves focus to Button1, so a second Enter presses it.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            If TextBox2.Text <> "" Then
                Button1.Focus()
            End If
        End If
    End Sub
End Class
