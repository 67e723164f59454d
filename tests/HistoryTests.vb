''' <summary>
''' Exercises frmMain's history lists: each test writes Shift_JIS history files into a fresh data
''' folder, starts the form, drives buttons, menu items and mouse moves, and checks both the list
''' views and the files the form rewrites. Keyword.history rows hold tab-separated keyword, date,
''' product URL, product name and standard image path; Memo.history rows hold keyword and date.
''' Context-menu commands need MenuOn first so the menu knows its list. Restarting with gSettings
''' cleared checks what was saved.
''' </summary>
Public Class HistoryTests

    ''' <summary>
    ''' Item texts (first column) in display order.
    ''' </summary>
    Private Shared Function Rows(lvw As ListView) As String()
        Return lvw.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    Private Shared Sub WriteHistory(ParamArray rows() As String)
        ' Each | becomes a tab, so "カメラ|date|||" gives five columns with URL, name and image
        ' empty.
        WriteShiftJis("Keyword.history", rows.Select(Function(r) r.Replace("|", vbTab)).ToArray())
    End Sub

    Private Shared Sub MoveOver(frm As frmMain, row As Integer)
        Dim r As Rectangle = frm.lvwSearch.Items(row).Bounds
        ' The point lies 40 px into the row at its vertical middle, so a hit test lands on that
        ' row; raised through OnMouseMove rather than moving the real pointer.
        Raise(frm.lvwSearch, "OnMouseMove", New MouseEventArgs(MouseButtons.None, 0, r.X + 40, r.Y + r.Height \ 2, 0))
    End Sub

    <Fact>
    Public Sub MemoFromTheButtonAndFromTheContextMenu()
        NewAppDir()
        WriteHistory("カメラ|2026/12/01 10:00:00|||")
        Dim frm As frmMain = StartMain()
        Try
            ' The surrounding spaces are trimmed, the memo tab (index 1) is selected, and
            ' Memo.history's first line starts with the keyword and a tab.
            frm.txtKeyword.Text = " メモ語 "
            frm.btnMemo.PerformClick()
            Assert.Equal({"メモ語"}, Rows(frm.lvwMemo))
            Assert.Equal(1, frm.tabHistory.SelectedIndex)
            Assert.StartsWith("メモ語" & vbTab, ReadShiftJis("Memo.history")(0))

            ' Through the context menu the selected row's keyword is memoed, and new memo rows go
            ' to the top.
            frm.lvwSearch.Items(0).Selected = True
            MenuOn(frm, frm.lvwSearch)
            frm.mniHistory_Memo.PerformClick()
            Assert.Equal({"カメラ", "メモ語"}, Rows(frm.lvwMemo))
            Assert.Equal(2, ReadShiftJis("Memo.history").Length)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub MemoOfTheNewestMemoAddsNoRow()
        NewAppDir()
        ' Memoing the keyword already at the top of the memo list adds nothing and keeps the
        ' order.
        WriteShiftJis("Memo.history", "同じ語" & vbTab & "2026/12/01 10:00:00", "古い語" & vbTab & "2026/11/01 10:00:00")
        Dim frm As frmMain = StartMain()
        Try
            frm.txtKeyword.Text = "同じ語"
            frm.btnMemo.PerformClick()
            Assert.Equal({"同じ語", "古い語"}, Rows(frm.lvwMemo))
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteRemovesCheckedOrSelectedRowsAndStaysDeleted()
        NewAppDir()
        WriteHistory("一|2026/12/03 10:00:00|||", "二|2026/12/02 10:00:00|https://www.shopfinder.example/item/2|品二|", "三|2026/12/01 10:00:00|||")
        WriteShiftJis("Memo.history", "メモA" & vbTab & "2026/12/02 10:00:00", "メモB" & vbTab & "2026/12/01 10:00:00")
        Dim frm As frmMain = StartMain()
        Try
            ' Rows 0 and 2 are checked and row 1 only selected; only 二 remains, so checked rows
            ' are deleted and the selection is ignored.
            frm.lvwSearch.Items(0).Checked = True
            frm.lvwSearch.Items(2).Checked = True
            frm.lvwSearch.Items(1).Selected = True
            MenuOn(frm, frm.lvwSearch)
            frm.mniHistory_Delete.PerformClick()
            Assert.Equal({"二"}, Rows(frm.lvwSearch))
            ' Every column except the date (index 1) must survive the rewrite: URL, name and the
            ' empty image column.
            Assert.Equal({"二", "https://www.shopfinder.example/item/2", "品二", ""}, ReadShiftJis("Keyword.history")(0).Split(vbTab(0)).Where(Function(c, i) i <> 1))

            frm.tabHistory.SelectedIndex = 1
            ' With no memo row checked, the selected row (メモB) is deleted.
            frm.lvwMemo.Items(1).Selected = True
            MenuOn(frm, frm.lvwMemo)
            frm.mniHistory_Delete.PerformClick()
            Assert.Equal({"メモA"}, Rows(frm.lvwMemo))
            Assert.Equal(1, ReadShiftJis("Memo.history").Length)
        Finally
            CloseMain(frm)
        End Try

        ' Cleared so StartMain reads settings again as a new run would, reloading both lists from
        ' the files.
        gSettings = Nothing
        frm = StartMain()
        Try
            Assert.Equal({"二"}, Rows(frm.lvwSearch))
            Assert.Equal({"メモA"}, Rows(frm.lvwMemo))
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub ProductPickRecordsNameUrlAndStandardImage()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Dim url As String = "https://www.shopfinder.example/item/ITM0000000000002"
        Try
            frm.txtKeyword.Text = "カメラ"
            ' The search fills lvwSearchImages; picking the second thumbnail opens its product URL
            ' and stores its name and URL in the newest keyword row.
            frm.btnSearch.PerformClick()
            frm.lvwSearchImages.Items(1).Selected = True
            frm.btnCostHikaku.PerformClick()
            Assert.True(Opened(url))
            Assert.Equal("一眼レフカメラ B200", frm.lvwSearch.Items(0).SubItems(1).Text)
            Assert.Equal(url, frm.lvwSearch.Items(0).SubItems(2).Text)
        Finally
            CloseMain(frm)
        End Try

        Dim columns As String() = ReadShiftJis("Keyword.history")(0).Split(vbTab(0))
        Assert.Equal(url, columns(2))
        Assert.Equal("一眼レフカメラ B200", columns(3))
        ' The image column names an existing file that is not under an \image\ folder.
        Assert.True(File.Exists(columns(4)))
        Assert.DoesNotContain("\image\", columns(4))

        gSettings = Nothing
        frm = StartMain()
        Try
            ' After reload, pStdImages maps the product URL to that image path.
            Assert.Equal(columns(4), DirectCast(Field(frm, "pStdImages"), SortedList)(url))
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub NoThumbnailSelectedOpensTheComparisonSite()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            ' With no thumbnail selected, the comparison site itself is opened.
            frm.btnCostHikaku.PerformClick()
            Assert.True(Opened(COST_HIKAKU))
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub HoverShowsTheRowsStandardImageOnly()
        Dim dir As String = NewAppDir()
        Dim png As String = AppFile("std.png")
        ' A blank 50×50 PNG becomes row 0's standard image; row 1 has none.
        Using bmp As New Bitmap(50, 50)
            bmp.Save(png, Imaging.ImageFormat.Png)
        End Using
        WriteHistory("画像あり|2026/12/02 10:00:00|https://www.shopfinder.example/item/1|品|" & png, "画像なし|2026/12/01 10:00:00|||")
        Dim frm As frmMain = StartMain()
        Try
            MoveOver(frm, 0)
            Assert.True(frm.picStdImage.Visible)
            Assert.NotNull(frm.picStdImage.Image)
            Dim shown As Image = frm.picStdImage.Image
            ' Moving over the same row again keeps the same Image object, so it is not loaded
            ' twice.
            MoveOver(frm, 0)
            Assert.Same(shown, frm.picStdImage.Image)

            MoveOver(frm, 1)
            Assert.False(frm.picStdImage.Visible)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub RankingOpensTheBestSellersOfThePickedGenre()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            ' Before any search the ranking uses category=0; after a search, picking the third
            ' node of tvwSearchClass gives category=2.
            frm.btnRanking.PerformClick()
            Assert.True(Opened("https://www.shopfinder.example/ranking/?category=0"))
            frm.txtKeyword.Text = "カメラ"
            frm.btnSearch.PerformClick()
            frm.tvwSearchClass.SelectedNode = frm.tvwSearchClass.Nodes(2)
            frm.btnRanking.PerformClick()
            Assert.True(Opened("https://www.shopfinder.example/ranking/?category=2"))
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub SpecComparisonNeedsTwoCheckedProducts()
        NewAppDir()
        Dim u1 As String = "https://www.shopfinder.example/item/A?x=1"
        Dim u2 As String = "https://www.shopfinder.example/item/B"
        WriteHistory("一|2026/12/03 10:00:00|" & u1 & "|品一|", "二|2026/12/02 10:00:00|||", "三|2026/12/01 10:00:00|" & u2 & "|品三|")
        Dim frm As frmMain = StartMain()
        Try
            ' Two rows are checked but row 1 has no URL, so only one product counts and
            ' frmNotSelect appears; OnDialog is set before the click because the modal dialog
            ' blocks PerformClick until it closes.
            frm.lvwSearch.Items(0).Checked = True
            frm.lvwSearch.Items(1).Checked = True
            Dim message As String = Nothing
            OnDialog(Of frmNotSelect)(Sub(dlg)
                                          message = dlg.lblMsg.Text
                                          dlg.btnHelp.PerformClick()
                                      End Sub)
            frm.btnSpecComp.PerformClick()
            Assert.False(String.IsNullOrEmpty(message))
            Assert.True(Opened("https://www.shop-tool.example/software/help.html"))

            ' Now two checked rows have URLs; the compare URL lists them in row order, each EUC-JP
            ' encoded, so u1's ? and = are escaped too.
            frm.lvwSearch.Items(2).Checked = True
            MenuOn(frm, frm.lvwSearch)
            frm.mniHistory_SpecComp.PerformClick()
            Assert.True(Opened(COST_HIKAKU & "/compare.html?url=" & EucJp(u1) & "&url=" & EucJp(u2)))
        Finally
            CloseMain(frm)
        End Try
    End Sub

End Class
