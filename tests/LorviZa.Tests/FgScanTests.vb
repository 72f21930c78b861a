''' <summary>
''' Drives the FG scanning screen end to end. Each test opens it from the main menu and feeds the
''' PDS, E-KB and TAG boxes as a scanner would. It then checks TB_CHECK_SEQ, TB_CHECK_ACTIVITY_LOG,
''' the alert log and the FG Scan menu lock. All tests share one database and one UI thread, so each
''' test builds its PDS numbers and tags with NewName to avoid rows left by other tests.
''' </summary>
Public Class FgScanTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        ' xUnit calls Dispose after every test. Clearing the locks here keeps a test that ends
        ' locked, such as every mismatch case, from leaving the next test on a locked screen.
        UnlockAll()
    End Sub

    <Fact>
    Public Sub OrderScannedLineByLineIsSavedAsFgChecked()
        Dim pds As String = NewName("FG")
        Dim order As List(Of OrderLine) = NewOrder(pds, 2)
        Dim fg As Global.LorviZa.Form2 = OpenFg()
        ScanFg(fg, pds, order)

        ' ORDER BY line-no makes saved(i) line up with order(i) in the loop below.
        Dim saved As List(Of Object()) = Query("SELECT [line-no], fgcheck, [tag007-number], [ekb-number], [part-code], sequence FROM TB_CHECK_SEQ WHERE [pds-number]=@p0 ORDER BY [line-no]", pds)
        Assert.Equal(2, saved.Count)
        For i As Integer = 0 To 1
            Assert.Equal(order(i).LineNo, saved(i)(0))
            Assert.Equal(True, saved(i)(1))
            ' ScanFg adds a fresh PO as the tag's third field, so only the material$sequence$
            ' prefix can be compared.
            Assert.StartsWith(order(i).Material & "$" & order(i).Sequence & "$", CStr(saved(i)(2)))
            Assert.Equal(order(i).Ekb, saved(i)(3))
            ' The part-code column is expected to hold the kanban number, not the part.
            Assert.Equal(order(i).Kanban, saved(i)(4))
            Assert.Equal(order(i).Sequence, saved(i)(5))
        Next
        ' The history test logs four OK rows for a one-line order. Here two lines give six, so
        ' each extra line adds two rows.
        Assert.Equal(6, LogRows(pds, "OK").Count)
        Assert.Empty(LogRows(pds, "ERROR"))
        ' After the last tag the screen has reset: the PDS box is open again and the list is
        ' empty.
        Assert.True(OnUi(Function() fg.txtPDS.Enabled AndAlso fg.ListView1.Items.Count = 0))
        Assert.False(IsLocked("FG Scan"))

        ' Scanning a finished PDS again lists nothing, keeps E-KB closed and logs an OK message
        ' saying the PDS was already checked. The row count must stay at two.
        Scan(fg.txtPDS, pds)
        Assert.True(OnUi(Function() fg.ListView1.Items.Count = 0 AndAlso Not fg.txtEKB.Enabled))
        Assert.Contains(LogRows(pds, "OK"), Function(row) CStr(row(1)).Contains("ถูกตรวจสอบแล้ว"))
        Assert.Equal(2, Query("SELECT * FROM TB_CHECK_SEQ WHERE [pds-number]=@p0", pds).Count)
    End Sub

    <Fact>
    Public Sub EmptyPdsWritesNothingAndKeepsTheLaterStepsClosed()
        Dim fg As Global.LorviZa.Form2 = OpenFg()
        ' A blank PDS has no number to filter by, so the whole log table is counted.
        Dim logged As Object = Query("SELECT COUNT(*) FROM TB_CHECK_ACTIVITY_LOG")(0)(0)
        Dim alertsBefore As Integer = Alerts().Length
        ' A PDS of spaces only counts as empty, and the box is cleared.
        Scan(fg.txtPDS, "   ")
        Assert.Equal(logged, Query("SELECT COUNT(*) FROM TB_CHECK_ACTIVITY_LOG")(0)(0))
        Assert.Equal(alertsBefore, Alerts().Length)
        Assert.True(OnUi(Function() Not fg.txtEKB.Enabled AndAlso Not fg.txtTAG.Enabled AndAlso fg.txtPDS.Text = ""))
        Assert.False(IsLocked("FG Scan"))
    End Sub

    <Theory>
    <InlineData("unknown PDS", "Alert : ไม่พบข้อมูลสำหรับ PDS นี้")>
    <InlineData("wrong e-kanban", "ไม่ถูกต้อง")>
    <InlineData("tag without three fields", "Format ไม่ถูกต้อง!")>
    <InlineData("tag of another material", "Part ใน TAG")>
    <InlineData("tag used before", "ซ้ำ ในระบบ!")>
    <InlineData("tag of an earlier line", "ซ้ำ ในตาราง!")>
    Public Sub MismatchAlertsLocksAndLeavesTheLineUnchecked(mismatch As String, alertText As String)
        Dim pds As String = NewName("FGR")
        Dim order As List(Of OrderLine) = NewOrder(pds, 2)
        Dim line As OrderLine = order(0)
        Dim fg As Global.LorviZa.Form2 = OpenFg()
        Dim alertsBefore As Integer = Alerts().Length
        If mismatch = "unknown PDS" Then
            ' This fresh name was never put into TB_SCP_ORDER.
            pds = NewName("NONE")
            Scan(fg.txtPDS, pds)
        Else
            Scan(fg.txtPDS, pds)
            If mismatch = "wrong e-kanban" Then
                ' The correct E-KB is the part number without dashes, so appending "9" can never
                ' match it.
                Scan(fg.txtEKB, line.Ekb & "9")
            Else
                ' A well-formed tag is material$sequence$PO. The cases below break exactly one
                ' part of it.
                Dim tag As String = line.Material & "$" & line.Sequence & "$" & NewName("PO")
                Select Case mismatch
                    Case "tag without three fields" : tag = line.Material & "$" & line.Sequence
                    Case "tag of another material" : tag = "X" & tag
                    ' This stores the same tag, already FG-checked, under another PDS, so scanning
                    ' it here finds a duplicate in the system.
                    Case "tag used before" : Execute("INSERT INTO TB_CHECK_SEQ([pds-number],[line-no],[tag007-number],fgcheck) VALUES(@p0,1,@p1,1)", NewName("OLD"), tag)
                    Case "tag of an earlier line"
                        Scan(fg.txtEKB, line.Ekb)
                        Scan(fg.txtTAG, tag)
                        line = order(1)
                End Select
                Scan(fg.txtEKB, line.Ekb)
                Scan(fg.txtTAG, tag)
            End If
        End If

        ' The alert file builds up across tests, so only the alerts sent after alertsBefore count.
        Dim sent As String() = Alerts().Skip(alertsBefore).ToArray()
        Assert.Single(sent)
        Assert.Contains("FG: ❌ ", sent(0))
        Assert.Contains(alertText, sent(0))
        Assert.True(IsLocked("FG Scan"))
        Assert.Single(LogRows(pds, "ERROR"))
        Assert.Empty(Query("SELECT * FROM TB_CHECK_SEQ WHERE [pds-number]=@p0", pds))
        If mismatch <> "unknown PDS" Then
            ' The list rows are indexed from zero, so LineNo 2 is item 1. Column 4 still reads "0"
            ' for the rejected line.
            Assert.Equal("0", OnUi(Function() fg.ListView1.Items(line.LineNo - 1).SubItems(4).Text))
        End If
    End Sub

    ''' <summary>
    ''' The database fails at the last tag: the status query, or the second of the two inserts.
    ''' The screen must not crash, and no line of the order may stay saved as FG-checked.
    ''' </summary>
    <Theory>
    <InlineData("status query fails")>
    <InlineData("second insert fails")>
    Public Sub DatabaseErrorAtTheSaveLeavesNoLineSaved(fault As String)
        Dim pds As String = NewName("FGE")
        Dim order As List(Of OrderLine) = NewOrder(pds, 2)
        Dim tags As String() = order.Select(Function(line) line.Material & "$" & line.Sequence & "$" & NewName("PO")).ToArray()
        Dim fg As Global.LorviZa.Form2 = OpenFg()
        Scan(fg.txtPDS, pds)
        Scan(fg.txtEKB, order(0).Ekb)
        ' The first line goes through normally, so the fault hits only the last tag.
        Scan(fg.txtTAG, tags(0))
        Scan(fg.txtEKB, order(1).Ekb)
        If fault = "status query fails" Then
            ' This row for the PDS has fgcheck left empty, and renaming fgcheck makes any
            ' statement that names that column fail.
            Execute("INSERT INTO TB_CHECK_SEQ([pds-number],[line-no]) VALUES(@p0,1)", pds)
            WhileTheDatabaseFails("ALTER TABLE TB_CHECK_SEQ RENAME COLUMN fgcheck TO fgcheck_off", "ALTER TABLE TB_CHECK_SEQ RENAME COLUMN fgcheck_off TO fgcheck",
                                  Sub() Scan(fg.txtTAG, tags(1)))
        Else
            Execute("INSERT INTO TB_CHECK_SEQ([pds-number],[line-no],[tag007-number]) VALUES(@p0,2,@p1)", NewName("OLD"), tags(1))
            WhileTheDatabaseFails("CREATE UNIQUE INDEX UX_TEST_TAG ON TB_CHECK_SEQ([tag007-number])", "DROP INDEX UX_TEST_TAG", Sub() Scan(fg.txtTAG, tags(1)))
        End If

        Assert.Empty(Query("SELECT * FROM TB_CHECK_SEQ WHERE [pds-number]=@p0 AND fgcheck=1", pds))
    End Sub

    <Fact>
    Public Sub LockShowsAfterATickAndOnlyAnFgUserUnlocks()
        Dim supervisor As String = NewName("fg")
        AddUser(supervisor, "secret", "FG")
        Dim dvUser As String = NewName("dv")
        AddUser(dvUser, "secret", "DV")
        Dim pds As String = NewName("FGL")
        NewOrder(pds, 1)
        Dim fg As Global.LorviZa.Form2 = OpenFg()
        Scan(fg.txtPDS, pds)
        ' A wrong E-KB locks the menu.
        Scan(fg.txtEKB, "WRONG")
        ' The lock label and read-only boxes appear only on a timer tick, so the test waits rather
        ' than checking once.
        Assert.True(WaitFor(Function() fg.lbLock.Text = "LOCK" AndAlso fg.txtPDS.ReadOnly AndAlso fg.txtEKB.ReadOnly AndAlso fg.txtTAG.ReadOnly))

        Click(fg.Button1)
        Dim login As Global.LorviZa.FGLogin = Forms.FGLogin
        Assert.True(OnUi(Function() login.Visible AndAlso Not fg.Visible))
        Dim alertsBefore As Integer = Alerts().Length
        ' Both tries are refused: the first has a wrong password, the second the right password
        ' but a DV-level user.
        For Each refused As String() In {New String() {supervisor, "wrong"}, New String() {dvUser, "secret"}}
            EnterLogin(login.TextBox1, login.TextBox2, login.Button1, refused(0), refused(1))
            Assert.True(IsLocked("FG Scan"))
            Assert.True(OnUi(Function() login.Visible))
        Next
        ' An unlock that the database refuses is neither announced nor left.
        WhileTheDatabaseFails("ALTER TABLE TB_MENU_LOCK RENAME COLUMN UserBy TO UserBy_off", "ALTER TABLE TB_MENU_LOCK RENAME COLUMN UserBy_off TO UserBy",
                              Sub() EnterLogin(login.TextBox1, login.TextBox2, login.Button1, supervisor, "secret"))
        ' Renaming UserBy makes the unlock write fail, so the lock must stay and the login screen
        ' must stay open.
        Assert.True(IsLocked("FG Scan"))
        Assert.True(OnUi(Function() login.Visible))

        EnterLogin(login.TextBox1, login.TextBox2, login.Button1, supervisor, "secret")
        Assert.False(IsLocked("FG Scan"))
        ' Single() over the alerts since alertsBefore proves that the refused and failed tries
        ' sent no alert.
        Assert.Contains("FG: 🔑  User : " & supervisor & " ทำการปลดล๊อคเรียบร้อย", Alerts().Skip(alertsBefore).Single())
        Assert.True(OnUi(Function() fg.Visible AndAlso Not login.Visible AndAlso login.TextBox1.Text = ""))
        ' Clearing the lock label and reopening the boxes also waits for a timer tick.
        Assert.True(WaitFor(Function() fg.lbLock.Text = "" AndAlso Not fg.txtEKB.ReadOnly))
    End Sub
End Class
