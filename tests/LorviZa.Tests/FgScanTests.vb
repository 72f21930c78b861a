Public Class FgScanTests
    Implements IDisposable

    Public Sub Dispose() Implements IDisposable.Dispose
        UnlockAll()
    End Sub

    <Fact>
    Public Sub MainMenuOpensEachScreen()
        OnUi(Sub() Forms.Form1.Show())
        Click(Forms.Form1.btnFG)
        Assert.True(OnUi(Function() Forms.Form2.Visible AndAlso Not Forms.Form1.Visible))
        Click(Forms.Form2.MenuItem1)
        Click(Forms.Form1.btnDV)
        Assert.True(OnUi(Function() Forms.Form5.Visible AndAlso Not Forms.Form1.Visible))
        Click(Forms.Form5.MenuItem1)
        Click(Forms.Form1.Button1)
        Assert.True(OnUi(Function() Forms.Form4.Visible AndAlso Not Forms.Form1.Visible))
        Click(Forms.Form4.MenuItem1)
        Assert.True(OnUi(Function() Forms.Form1.Visible))
    End Sub

    <Fact>
    Public Sub OrderScannedLineByLineIsSavedAsFgChecked()
        Dim pds As String = NewName("FG")
        Dim order As List(Of OrderLine) = NewOrder(pds, 2)
        Dim fg As Global.LorviZa.Form2 = OpenFg()
        ScanFg(fg, pds, order)

        Dim saved As List(Of Object()) = Query("SELECT [line-no], fgcheck, [tag007-number], [ekb-number], [part-code], sequence FROM TB_CHECK_SEQ WHERE [pds-number]=@p0 ORDER BY [line-no]", pds)
        Assert.Equal(2, saved.Count)
        For i As Integer = 0 To 1
            Assert.Equal(order(i).LineNo, saved(i)(0))
            Assert.Equal(True, saved(i)(1))
            Assert.StartsWith(order(i).Material & "$" & order(i).Sequence & "$", CStr(saved(i)(2)))
            Assert.Equal(order(i).Ekb, saved(i)(3))
            Assert.Equal(order(i).Kanban, saved(i)(4))
            Assert.Equal(order(i).Sequence, saved(i)(5))
        Next
        Assert.Equal(6, LogRows(pds, "OK").Count)
        Assert.Empty(LogRows(pds, "ERROR"))
        Assert.True(OnUi(Function() fg.txtPDS.Enabled AndAlso fg.ListView1.Items.Count = 0))
        Assert.False(IsLocked("FG Scan"))

        Scan(fg.txtPDS, pds)
        Assert.True(OnUi(Function() fg.ListView1.Items.Count = 0 AndAlso Not fg.txtEKB.Enabled))
        Assert.Contains(LogRows(pds, "OK"), Function(row) CStr(row(1)).Contains("ถูกตรวจสอบแล้ว"))
    End Sub
End Class
