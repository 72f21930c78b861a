''' <summary>
''' Checks that the main menu opens each screen and that the history screen lists a PDS's log
''' messages newest first. An unknown PDS shows an empty history list.
''' </summary>
Public Class MenuAndHistoryTests
    <Fact>
    Public Sub MainMenuOpensEachScreen()
        OnUi(Sub() Forms.Form1.Show())
        Click(Forms.Form1.btnFG)
        Assert.True(OnUi(Function() Forms.Form2.Visible AndAlso Not Forms.Form1.Visible))
        ' MenuItem1 has to bring Form1 back, because Click waits until the next menu button can be
        ' selected.
        Click(Forms.Form2.MenuItem1)
        Click(Forms.Form1.btnDV)
        Assert.True(OnUi(Function() Forms.Form5.Visible AndAlso Not Forms.Form1.Visible))
        Click(Forms.Form5.MenuItem1)
        Click(Forms.Form1.Button1)
        Assert.True(OnUi(Function() Forms.Form4.Visible AndAlso Not Forms.Form1.Visible))
        Click(Forms.Form4.MenuItem1)
        Assert.True(OnUi(Function() Forms.Form1.Visible AndAlso Not Forms.Form4.Visible))
    End Sub

    <Fact>
    Public Sub HistoryListsAScannedPdsNewestFirst()
        Dim pds As String = NewName("H")
        ScanFg(OpenFg(), pds, NewOrder(pds, 1))
        OnUi(Sub() Forms.Form1.Show())
        Click(Forms.Form1.Button1)
        Dim history As Global.LorviZa.Form4 = Forms.Form4
        Scan(history.txtPDS, pds)

        ' There is no ORDER BY, so rows come in table order. Reversed, they must match the list
        ' exactly.
        Dim logged As List(Of Object()) = Query("SELECT message FROM TB_CHECK_ACTIVITY_LOG WHERE [pds-number]=@p0", pds)
        Dim listed As String() = OnUi(Function() history.ListView1.Items.Cast(Of ListViewItem)().Select(Function(item) item.SubItems(5).Text).ToArray())
        ' A one-line order logs four rows.
        Assert.Equal(4, logged.Count)
        Assert.Equal(logged.Select(Function(row) CStr(row(0))).Reverse(), listed)
        ' The newest row shows the FG screen as its source.
        Assert.Equal("FG", OnUi(Function() history.ListView1.Items(0).SubItems(1).Text))

        Scan(history.txtPDS, NewName("NONE"))
        ' Scanning a PDS that has no history empties the list.
        Assert.Equal(0, OnUi(Function() history.ListView1.Items.Count))
    End Sub
End Class
