''' <summary>
''' Drives the DV scan screen (Form5) and DVLogin end to end. Each test names its own PDS, usually
''' has the order FG-checked first through FgCheckedOrder, and scans PDS, skid and e-kanban into the
''' form's text boxes. It then reads TB_CHECK_SEQ, the activity log, the alert log and the form's
''' state. Alerts are counted before the action, and only those after that count are compared. The
''' success case expects every line saved as DV-checked; the mismatch and database-failure cases
''' expect the DV Scan lock and no line with dvcheck=1. xUnit disposes each test's instance, so
''' UnlockAll runs after every test.
''' </summary>
Public Class DvScanTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        UnlockAll()
    End Sub

    Private Shared Function Skid(line As OrderLine) As String
        Return line.LineNo & "$" & line.Part & "$X$" & line.Sequence
    End Function

    ''' <summary>An order of two lines, FG-checked on the FG screen.</summary>
    Private Shared Function FgCheckedOrder(pds As String) As List(Of OrderLine)
        ' Two lines, so the save tests cover more than one row. ScanFg runs on a newly opened FG
        ' screen before the DV screen is opened.
        Dim order As List(Of OrderLine) = NewOrder(pds, 2)
        ScanFg(OpenFg(), pds, order)
        Return order
    End Function

    <Fact>
    Public Sub FgCheckedOrderScannedBySkidAndEkbIsSavedAsDvChecked()
        Dim pds As String = NewName("DV")
        Dim order As List(Of OrderLine) = FgCheckedOrder(pds)
        Dim dv As Global.LorviZa.Form5 = OpenDv()
        Scan(dv.txtPDS, pds)
        For Each line As OrderLine In order
            Scan(dv.txtSkid, Skid(line))
            Scan(dv.txtEKB, line.Ekb)
        Next

        ' Rows come back in line-no order so that row i can be compared with order(i). fgcheck is
        ' read too, to show that the DV save leaves the FG flag set.
        Dim saved As List(Of Object()) = Query("SELECT dvcheck, [skid-barcode], fgcheck FROM TB_CHECK_SEQ WHERE [pds-number]=@p0 ORDER BY [line-no]", pds)
        Assert.Equal(2, saved.Count)
        For i As Integer = 0 To 1
            Assert.Equal(True, saved(i)(0))
            Assert.Equal(Skid(order(i)), saved(i)(1))
            Assert.Equal(True, saved(i)(2))
        Next
        ' A clean run leaves no ERROR log row, an OK row carrying the save-success message, and
        ' the screen ready for the next PDS with the lock off.
        Assert.Empty(LogRows(pds, "ERROR"))
        Assert.Contains(LogRows(pds, "OK"), Function(row) CStr(row(1)).Contains("ตรวจสอบและบันทึกลงฐานข้อมูลสำเร็จ"))
        Assert.True(OnUi(Function() dv.txtPDS.Enabled AndAlso dv.ListView1.Items.Count = 0))
        Assert.False(IsLocked("DV Scan"))
    End Sub

    <Theory>
    <InlineData("PDS not FG-checked", "ยังไม่ได้ผ่านการตรวจสอบจาก FG")>
    <InlineData("wrong e-kanban", "Part ใน EKB")>
    Public Sub PdsOrEkbMismatchAlertsLocksAndSavesNothing(mismatch As String, alertText As String)
        Dim pds As String = NewName("DVR")
        Dim line As OrderLine
        ' Without ScanFg the order was never FG-checked, so the failure comes at the PDS scan. In
        ' that case no skid or e-kanban is scanned.
        If mismatch = "PDS not FG-checked" Then
            line = NewOrder(pds, 1)(0)
        Else
            line = FgCheckedOrder(pds)(0)
        End If
        Dim dv As Global.LorviZa.Form5 = OpenDv()
        ' Counted before the scans, so Skip(alertsBefore) leaves only this test's alerts. Exactly
        ' one is expected, with the DV failure prefix and the case's text.
        Dim alertsBefore As Integer = Alerts().Length
        Scan(dv.txtPDS, pds)
        If mismatch = "wrong e-kanban" Then
            Scan(dv.txtSkid, Skid(line))
            ' The right e-kanban with "9" appended, so the skid matches and only the e-kanban is
            ' wrong.
            Scan(dv.txtEKB, line.Ekb & "9")
        End If

        Dim sent As String() = Alerts().Skip(alertsBefore).ToArray()
        Assert.Single(sent)
        Assert.Contains("DV: ❌ ", sent(0))
        Assert.Contains(alertText, sent(0))
        Assert.True(IsLocked("DV Scan"))
        Assert.Single(LogRows(pds, "ERROR"))
        Assert.Empty(Query("SELECT * FROM TB_CHECK_SEQ WHERE [pds-number]=@p0 AND dvcheck=1", pds))
    End Sub

    <Theory>
    <InlineData("skid of another line", "Skid ลำดับไม่ถูกต้อง")>
    <InlineData("skid of another part", "Skid Part ไม่ถูกต้อง")>
    <InlineData("skid of another sequence", "Skid SEQ ไม่ถูกต้อง")>
    <InlineData("skid of another format", "Skid Barcode ผิดรูปแบบ")>
    Public Sub SkidMismatchLocksAndSavesNothingWithoutAlert(mismatch As String, errorText As String)
        Dim pds As String = NewName("DVS")
        Dim line As OrderLine = FgCheckedOrder(pds)(0)
        Dim dv As Global.LorviZa.Form5 = OpenDv()
        Dim alertsBefore As Integer = Alerts().Length
        Scan(dv.txtPDS, pds)
        Select Case mismatch
            Case "skid of another line" : Scan(dv.txtSkid, "2$" & line.Part & "$X$" & line.Sequence)
            Case "skid of another part" : Scan(dv.txtSkid, "1$X" & line.Part & "$X$" & line.Sequence)
            Case "skid of another sequence" : Scan(dv.txtSkid, "1$" & line.Part & "$X$9" & line.Sequence)
            Case "skid of another format" : Scan(dv.txtSkid, "1$" & line.Part & "$" & line.Sequence)
        End Select

        ' Unlike the PDS and e-kanban mismatches, a wrong skid must lock and log one ERROR without
        ' sending any alert.
        Assert.Equal(alertsBefore, Alerts().Length)
        Assert.True(IsLocked("DV Scan"))
        Dim errors As List(Of Object()) = LogRows(pds, "ERROR")
        Assert.Single(errors)
        Assert.Contains(errorText, CStr(errors(0)(1)))
        Assert.Empty(Query("SELECT * FROM TB_CHECK_SEQ WHERE [pds-number]=@p0 AND dvcheck=1", pds))
    End Sub

    ''' <summary>
    ''' The database fails at the last e-kanban: the status query, or the second of the two updates.
    ''' The screen must not crash, and no line of the order may stay saved as DV-checked.
    ''' </summary>
    <Theory>
    <InlineData("status query fails")>
    <InlineData("second update fails")>
    Public Sub DatabaseErrorAtTheSaveLeavesNoLineSaved(fault As String)
        Dim pds As String = NewName("DVE")
        Dim order As List(Of OrderLine) = FgCheckedOrder(pds)
        Dim dv As Global.LorviZa.Form5 = OpenDv()
        ' The first line is scanned in full and the second line's skid too, so the fault is in
        ' place only for the final e-kanban, where the save happens.
        Scan(dv.txtPDS, pds)
        Scan(dv.txtSkid, Skid(order(0)))
        Scan(dv.txtEKB, order(0).Ekb)
        Scan(dv.txtSkid, Skid(order(1)))
        If fault = "status query fails" Then
            ' Renaming dvcheck makes any statement naming that column fail during the last scan.
            ' The second statement puts the name back.
            WhileTheDatabaseFails("ALTER TABLE TB_CHECK_SEQ RENAME COLUMN dvcheck TO dvcheck_off", "ALTER TABLE TB_CHECK_SEQ RENAME COLUMN dvcheck_off TO dvcheck",
                                  Sub() Scan(dv.txtEKB, order(1).Ekb))
        Else
            Execute("INSERT INTO TB_CHECK_SEQ([pds-number],[line-no],[skid-barcode]) VALUES(@p0,2,@p1)", NewName("OLD"), Skid(order(1)))
            WhileTheDatabaseFails("CREATE UNIQUE INDEX UX_TEST_SKID ON TB_CHECK_SEQ([skid-barcode])", "DROP INDEX UX_TEST_SKID", Sub() Scan(dv.txtEKB, order(1).Ekb))
        End If

        ' Neither fault may leave the first line saved either. The check covers every line of the
        ' order, not only the one whose update failed.
        Assert.Empty(Query("SELECT * FROM TB_CHECK_SEQ WHERE [pds-number]=@p0 AND dvcheck=1", pds))
    End Sub

    <Fact>
    Public Sub LockShowsAfterATickAndOnlyADvUserUnlocks()
        Dim supervisor As String = NewName("dv")
        AddUser(supervisor, "secret", "DV")
        Dim fgUser As String = NewName("fg")
        AddUser(fgUser, "secret", "FG")
        Dim pds As String = NewName("DVL")
        Dim line As OrderLine = FgCheckedOrder(pds)(0)
        Dim dv As Global.LorviZa.Form5 = OpenDv()
        Scan(dv.txtPDS, pds)
        Scan(dv.txtSkid, Skid(line))
        Scan(dv.txtEKB, "WRONG")
        ' Polled, since the lock is expected to show only after a tick: LOCK in the label and all
        ' three scan boxes read-only.
        Assert.True(WaitFor(Function() dv.lbLock.Text = "LOCK" AndAlso dv.txtPDS.ReadOnly AndAlso dv.txtSkid.ReadOnly AndAlso dv.txtEKB.ReadOnly))

        Click(dv.Button1)
        Dim login As Global.LorviZa.DVLogin = Forms.DVLogin
        Assert.True(OnUi(Function() login.Visible AndAlso Not dv.Visible))
        Dim alertsBefore As Integer = Alerts().Length
        ' Two refusals: the DV user with a wrong password, and an FG user with the right one, whom
        ' CheckUSER's userlevel filter turns away. Each must leave the lock on and the login
        ' screen up.
        For Each refused As String() In {New String() {supervisor, "wrong"}, New String() {fgUser, "secret"}}
            EnterLogin(login.TextBox1, login.TextBox2, login.Button1, refused(0), refused(1))
            Assert.True(IsLocked("DV Scan"))
            Assert.True(OnUi(Function() login.Visible))
        Next
        ' An unlock that the database refuses is neither announced nor left.
        WhileTheDatabaseFails("ALTER TABLE TB_MENU_LOCK RENAME COLUMN UserBy TO UserBy_off", "ALTER TABLE TB_MENU_LOCK RENAME COLUMN UserBy_off TO UserBy",
                              Sub() EnterLogin(login.TextBox1, login.TextBox2, login.Button1, supervisor, "secret"))
        Assert.True(IsLocked("DV Scan"))
        Assert.True(OnUi(Function() login.Visible))

        EnterLogin(login.TextBox1, login.TextBox2, login.Button1, supervisor, "secret")
        Assert.False(IsLocked("DV Scan"))
        ' UserBy holds the name that performed the unlock.
        Assert.Equal(supervisor, Query("SELECT UserBy FROM TB_MENU_LOCK WHERE MenuName='DV Scan'")(0)(0))
        ' A single alert since the count taken before the refused and failed attempts, so none of
        ' those sent one. The double space comes from the prefix ending in a space and the text
        ' DVLogin sends starting with one.
        Assert.Contains("DV: 🔑  User : " & supervisor & " ทำการปลดล๊อคเรียบร้อย", Alerts().Skip(alertsBefore).Single())
        ' DVLogin clears TextBox2 before hiding, so the password is not kept in the hidden form.
        Assert.True(OnUi(Function() dv.Visible AndAlso Not login.Visible AndAlso login.TextBox2.Text = ""))
        ' Polled, since the DV screen's lock display is expected to clear only on a later tick.
        Assert.True(WaitFor(Function() dv.lbLock.Text = "" AndAlso Not dv.txtEKB.ReadOnly AndAlso Not dv.txtSkid.ReadOnly))
    End Sub
End Class
