' Test helper: runs the program's screens on one UI thread with a message loop, as Sub Main does,
' closes every message box they show, drives their boxes as a scanner does (text, then Enter),
' and reads and seeds DB_SEQ through the SQL Server stand-in with the program's own GetSQL.

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Class OrderLine
    Public LineNo As Integer
    Public Part As String
    Public Kanban As String
    Public Sequence As String
    Public Material As String
    Public ReadOnly Property Ekb As String
        Get
            Return Part.Replace("-", "")
        End Get
    End Property
End Class

Friend Module Station
    Private ReadOnly Ready As New ManualResetEventSlim()
    Private Invoker As Control
    Private Stamp As Integer = Environment.TickCount And &HFFFFFF

    ''' <summary>The UI thread's My.Forms: the program keeps its default instances per thread.</summary>
    Friend ReadOnly Property Forms As Global.LorviZa.My.MyProject.MyForms
        Get
            Return OnUi(Function() Global.LorviZa.My.MyProject.Forms)
        End Get
    End Property

    Friend Sub OnUi(action As Action)
        SyncLock Ready
            If Invoker Is Nothing Then
                Dim ui As New Thread(AddressOf UiLoop) With {.IsBackground = True}
                ui.SetApartmentState(ApartmentState.STA)
                ui.Start()
                Ready.Wait()
            End If
        End SyncLock
        Invoker.Invoke(action)
    End Sub

    Friend Function OnUi(Of T)(read As Func(Of T)) As T
        Dim value As T
        OnUi(Sub() value = read())
        Return value
    End Function

    Private Sub UiLoop()
        Invoker = New Control()
        Invoker.CreateControl()
        Dim closer As New Windows.Forms.Timer() With {.Interval = 100}
        AddHandler closer.Tick, Sub()
                                    For Each box As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name.StartsWith("MessageBox")).ToList()
                                        box.Close()
                                    Next
                                End Sub
        closer.Start()
        Ready.Set()
        Application.Run()
    End Sub

    ''' <summary>Types the text into the box and presses Enter, as the scanner does.</summary>
    Friend Sub Scan(box As TextBox, text As String)
        OnUi(Sub()
                 box.Text = text
                 GetType(Control).GetMethod("OnKeyPress", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(box, New Object() {New KeyPressEventArgs(ChrW(Keys.Enter))})
             End Sub)
    End Sub

    Friend Sub Click(button As Button)
        WaitFor(Function() button.CanSelect)
        OnUi(Sub() button.PerformClick())
    End Sub

    Friend Sub Click(item As MenuItem)
        OnUi(Sub() item.PerformClick())
    End Sub

    ''' <summary>Types a user and a password into an unlock screen, then presses UNLOCK.</summary>
    Friend Sub EnterLogin(userBox As TextBox, passwordBox As TextBox, unlockButton As Button, user As String, password As String)
        Scan(userBox, user)
        Scan(passwordBox, password)
        Click(unlockButton)
    End Sub

    ''' <summary>Waits up to five seconds, past a few ticks of the screens' 1.5 s timers.</summary>
    Friend Function WaitFor(condition As Func(Of Boolean)) As Boolean
        For i As Integer = 1 To 50
            If OnUi(condition) Then Return True
            Thread.Sleep(100)
        Next
        Return False
    End Function

    Friend Function NewName(prefix As String) As String
        Stamp += 1
        Return prefix & Stamp.ToString()
    End Function

    Friend Function Query(sql As String, ParamArray values As Object()) As List(Of Object())
        Dim rows As New List(Of Object())
        Using conn As New SqlConnection(Global.LorviZa.GetSQL.ConnectString)
            conn.Open()
            Using reader As SqlDataReader = Command(conn, sql, values).ExecuteReader()
                While reader.Read()
                    Dim row(reader.FieldCount - 1) As Object
                    reader.GetValues(row)
                    rows.Add(row)
                End While
            End Using
        End Using
        Return rows
    End Function

    Friend Sub Execute(sql As String, ParamArray values As Object())
        Using conn As New SqlConnection(Global.LorviZa.GetSQL.ConnectString)
            conn.Open()
            Command(conn, sql, values).ExecuteNonQuery()
        End Using
    End Sub

    Private Function Command(conn As SqlConnection, sql As String, values As Object()) As SqlCommand
        Dim cmd As New SqlCommand(sql, conn)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("@p" & i, values(i))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Takes a step while one statement, as the stand-in's SQLite takes it, makes some of the
    ''' program's SQL fail; another statement undoes it afterwards.
    ''' </summary>
    Friend Sub WhileTheDatabaseFails(breakSql As String, undoSql As String, stepTaken As Action)
        Execute(breakSql)
        Try
            stepTaken()
        Finally
            Execute(undoSql)
        End Try
    End Sub

    Friend Function IsLocked(menuName As String) As Boolean
        Return CBool(Query("SELECT IsLocked FROM TB_MENU_LOCK WHERE MenuName=@p0", menuName)(0)(0))
    End Function

    Friend Sub UnlockAll()
        Execute("UPDATE TB_MENU_LOCK SET IsLocked=0")
    End Sub

    ''' <summary>Puts an order of the given number of lines, and its parts' materials, into DB_SEQ.</summary>
    Friend Function NewOrder(pds As String, lines As Integer) As List(Of OrderLine)
        Dim order As New List(Of OrderLine)
        For n As Integer = 1 To lines
            Dim line As New OrderLine With {.LineNo = n, .Part = NewName("P-" & n & "-"), .Kanban = NewName("KB"), .Sequence = "00" & n, .Material = NewName("M")}
            Execute("INSERT INTO TB_SCP_ORDER([pds-number],[line-no],[part-no],[kanban-no],sequence) VALUES(@p0,@p1,@p2,@p3,@p4)", pds, n, line.Part, line.Kanban, line.Sequence)
            Execute("INSERT INTO TB_MASTER_MATERIAL(customer_material,material) VALUES(@p0,@p1)", line.Part, line.Material)
            order.Add(line)
        Next
        Return order
    End Function

    Friend Sub AddUser(name As String, password As String, level As String)
        Execute("INSERT INTO TB_MASTER_USER(id,username,password,userlevel) VALUES(@p0,@p1,@p2,@p3)", CInt(Query("SELECT COUNT(*) FROM TB_MASTER_USER")(0)(0)) + 1, name, password, level)
    End Sub

    Friend Function LogRows(pds As String, messageType As String) As List(Of Object())
        Return Query("SELECT barcode_type, message FROM TB_CHECK_ACTIVITY_LOG WHERE [pds-number]=@p0 AND message_type=@p1", pds, messageType)
    End Function

    ''' <summary>The alerts the gateway stand-in has logged so far (ALERT_LOG names its file).</summary>
    Friend Function Alerts() As String()
        Dim path As String = Environment.GetEnvironmentVariable("ALERT_LOG")
        Return If(File.Exists(path), File.ReadAllLines(path), New String() {})
    End Function

    ''' <summary>Opens the FG screen from Form1 and clears it.</summary>
    Friend Function OpenFg() As Global.LorviZa.Form2
        OnUi(Sub() Forms.Form1.Show())
        Click(Forms.Form1.btnFG)
        Click(Forms.Form2.btnClear)
        Return Forms.Form2
    End Function

    ''' <summary>Opens the DV screen from Form1 and clears it.</summary>
    Friend Function OpenDv() As Global.LorviZa.Form5
        OnUi(Sub() Forms.Form1.Show())
        Click(Forms.Form1.btnDV)
        Click(Forms.Form5.btnClear)
        Return Forms.Form5
    End Function

    ''' <summary>Scans a whole order on the FG screen: PDS, then E-KB and TAG07 for each line.</summary>
    Friend Sub ScanFg(fg As Global.LorviZa.Form2, pds As String, order As List(Of OrderLine))
        Scan(fg.txtPDS, pds)
        For Each line As OrderLine In order
            Scan(fg.txtEKB, line.Ekb)
            Scan(fg.txtTAG, line.Material & "$" & line.Sequence & "$" & NewName("PO"))
        Next
    End Sub
End Module
