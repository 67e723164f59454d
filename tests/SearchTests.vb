''' <summary>
''' Searches through the stub server, which writes each result file a few seconds after the
''' request, so every search polls through 404s first.
''' </summary>
Public Class SearchTests

    ''' <summary>
    ''' Search fills the keyword box and clicks search, as a user would. It then returns the last
    ''' URL in the browser log, or Nothing when the log is empty. A search that opens nothing still
    ''' returns an earlier URL, so callers must compare log lengths to prove no request was made.
    ''' </summary>
    Private Shared Function Search(frm As frmMain, keyword As String) As String
        frm.txtKeyword.Text = keyword
        frm.btnSearch.PerformClick()
        Return BrowserLog().LastOrDefault()
    End Function

    ''' <summary>
    ''' Captions returns the item texts in display order, so a whole page can be checked against one
    ''' array.
    ''' </summary>
    Private Shared Function Captions(frm As frmMain) As String()
        Return frm.lvwSearchImages.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).ToArray()
    End Function

    ''' <summary>
    ''' Pixel follows the item's ImageIndex into the shared image list. The image there must be a
    ''' Bitmap, or DirectCast throws.
    ''' </summary>
    Private Shared Function Pixel(frm As frmMain, index As Integer, x As Integer, y As Integer) As Color
        Return DirectCast(frm.imgStdList.Images(frm.lvwSearchImages.Items(index).ImageIndex), Bitmap).GetPixel(x, y)
    End Function

    <Fact>
    Public Sub SearchShowsFirstPageGenresAndHistory()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            Dim url As String = Search(frm, "カメラ")
            ' The keyword is sent EUC-JP encoded, and category 0 means all genres. Only the prefix
            ' up to "&navi=" is fixed, because the navi value differs per search.
            Assert.StartsWith("https://www.shopfinder.example/search/DstItemSearch.php?kind=6&category=0&keyword=" & EucJp("カメラ") & "&navi=", url)
            Assert.Equal({"デジタルカメラ A100", "一眼レフカメラ B200", "ミラーレスカメラ C300", "カメラ三脚 D10"}, Captions(frm))
            Assert.Equal("https://www.shopfinder.example/item/BST0000000000001", frm.lvwSearchImages.Items(0).Tag)
            ' Only the first item is expected to get the LemonChiffon background; the second keeps
            ' another colour.
            Assert.Equal(Color.LemonChiffon, frm.lvwSearchImages.Items(0).BackColor)
            Assert.NotEqual(Color.LemonChiffon, frm.lvwSearchImages.Items(1).BackColor)
            ' Yahoo and Rakuten stamps cover the thumbnail's top left corner; a plain shop's doesn't.
            Assert.Equal(Color.White.ToArgb(), Pixel(frm, 0, 5, 10).ToArgb())
            Assert.Equal(Color.White.ToArgb(), Pixel(frm, 1, 5, 10).ToArgb())
            ' For the plain shop's item the corner pixel equals the centre pixel, so nothing was
            ' drawn over the corner.
            Assert.Equal(Pixel(frm, 3, 25, 25), Pixel(frm, 3, 5, 10))
            ' The tree's top level holds the all-genres root followed by the two genres from the
            ' result.
            Assert.Equal({"全てのジャンル", "家電", "本"}, frm.tvwSearchClass.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            Assert.Equal("1", frm.txtPage.Text)
            Assert.True(frm.btnFwd.Enabled)
            Assert.False(frm.btnPrev.Enabled)
            Assert.Equal("カメラ", frm.lvwSearch.Items(0).Text)
            Assert.StartsWith("カメラ" & vbTab, ReadShiftJis("Keyword.history")(0))

            ' The result files appeared only after the first polls were answered 404.
            Dim navi As String = Web.HttpUtility.UrlDecode(url.Substring(url.IndexOf("&navi=") + 6).Split("&"c)(0))
            ' The navi value is the text after "&navi=" (6 characters) up to the next "&",
            ' URL-decoded. Every server log line that requested its .end file counts as one poll.
            Dim polls As String() = File.ReadAllLines(Environment.GetEnvironmentVariable("JALNODOR_SERVER_LOG")).Where(Function(l) l.Contains("GET /navi/" & navi & ".end")).ToArray()
            ' The first poll must have been a 404 and the last a 200, which shows the client kept
            ' polling until the file existed.
            Assert.Contains("404", polls.First())
            Assert.Contains("200", polls.Last())
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub GenrePickSearchesTheKeywordInThatGenre()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            Search(frm, "カメラ")
            frm.txtKeyword.Text = "edited"
            frm.tvwSearchClass.SelectedNode = frm.tvwSearchClass.Nodes(1)
            ' Although the box now says "edited", the genre search carries the previous search's
            ' keyword with category 1.
            Assert.StartsWith("https://www.shopfinder.example/search/DstItemSearch.php?kind=6&category=1&keyword=" & EucJp("カメラ") & "&", BrowserLog().Last())
            Dim cur As TreeNode = frm.tvwSearchClass.SelectedNode
            Assert.Equal("家電", cur.Text)
            ' The picked genre gains child nodes from its own result.
            Assert.Equal({"カメラ", "テレビ"}, cur.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))

            frm.tvwSearchClass.SelectedNode = cur.Nodes(1)
            ' Picking a subgenre sends category 12. The tree keeps that node selected under its
            ' parent.
            Assert.Contains("&category=12&", BrowserLog().Last())
            Assert.Equal("テレビ", frm.tvwSearchClass.SelectedNode.Text)
            Assert.Equal("家電", frm.tvwSearchClass.SelectedNode.Parent.Text)
            Assert.Equal({"カメラ付きテレビ H32", "テレビ会議カメラ J9"}, Captions(frm))
            ' Two items fit on one page, so there is no next page.
            Assert.False(frm.btnFwd.Enabled)

            ' The root after a genre searches all genres again.
            frm.tvwSearchClass.SelectedNode = frm.tvwSearchClass.Nodes(0)
            Assert.Contains("&category=0&", BrowserLog().Last())
            Assert.Equal("全てのジャンル", frm.tvwSearchClass.SelectedNode.Text)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub PagingReadsEachPageOnceAndShowsOnlyItsItems()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            Search(frm, "カメラ")
            frm.btnFwd.PerformClick()
            Dim page2 As String() = Captions(frm)
            Assert.Equal({"トイカメラ E5", "防水カメラ F60", "カメラバッグ G7", "カメラ付きテレビ H32"}, page2)
            Assert.Equal("2", frm.txtPage.Text)
            Assert.True(frm.btnPrev.Enabled)
            ' The item without image and the one whose image the server lacks both get the placeholder.
            Assert.Equal(Pixel(frm, 0, 25, 25), Pixel(frm, 1, 25, 25))
            Assert.NotEqual(Pixel(frm, 0, 25, 25), Pixel(frm, 2, 25, 25))

            frm.btnFwd.PerformClick()
            Assert.Equal({"テレビ会議カメラ J9", "小説 カメラの眼", "カメラ入門ガイド"}, Captions(frm))
            Assert.Equal("3", frm.txtPage.Text)
            Assert.False(frm.btnFwd.Enabled)
            ' Three pages of 4, 4 and 3 items give 11 images, one per item.
            Assert.Equal(11, frm.imgStdList.Images.Count)

            frm.btnPrev.PerformClick()
            Assert.Equal(page2, Captions(frm))
            ' Going back adds no images, so an earlier page is not read or loaded again.
            Assert.Equal(11, frm.imgStdList.Images.Count)
            frm.btnPrev.PerformClick()
            Assert.Equal("1", frm.txtPage.Text)
            Assert.False(frm.btnPrev.Enabled)
            Assert.Equal("デジタルカメラ A100", Captions(frm)(0))
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub SearchThatFindsNothingShowsNoItems()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            Search(frm, "ない物")
            Assert.Empty(frm.lvwSearchImages.Items)
            Assert.Equal("ない物", frm.lvwSearch.Items(0).Text)
            Assert.Equal("1", frm.txtPage.Text)
            Assert.False(frm.btnFwd.Enabled)
            ' Even with no results the root node is present and the page stays at 1.
            Assert.Equal("全てのジャンル", frm.tvwSearchClass.Nodes(0).Text)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub EmptyOrUrlKeywordSearchesNothing()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            Dim before As Integer = BrowserLog().Length
            Search(frm, "  ")
            Search(frm, "http://www.example.com/")
            ' Both a blank keyword and a URL-like keyword leave the browser log the same length
            ' and the history empty.
            Assert.Equal(before, BrowserLog().Length)
            Assert.Empty(frm.lvwSearch.Items)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub HistoryKeepsOneRowPerKeywordAndAtMostMaxResult()
        NewAppDir()
        ' MaxResult is 2, and the history already holds two rows; the カメラ row stores a product
        ' name and URL.
        WriteSettings(New clsSettings With {.MaxResult = 2})
        WriteShiftJis("Keyword.history",
                      "テレビ" & vbTab & "2026/12/02 10:00:00" & vbTab & vbTab & vbTab,
                      "カメラ" & vbTab & "2026/12/01 10:00:00" & vbTab & "https://www.shopfinder.example/item/X" & vbTab & "品名" & vbTab)
        Dim frm As frmMain = StartMain()
        Try
            Search(frm, "カメラ")
            ' Searching a keyword already in the history moves it to the top without a duplicate
            ' row and keeps its stored name and URL.
            Assert.Equal({"カメラ", "テレビ"}, frm.lvwSearch.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal("品名", frm.lvwSearch.Items(0).SubItems(1).Text)
            Assert.Equal("https://www.shopfinder.example/item/X", frm.lvwSearch.Items(0).SubItems(2).Text)

            Search(frm, "小説")
            Assert.Equal({"小説", "カメラ"}, frm.lvwSearch.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            ' A third keyword pushes out the oldest row, so both the list and the file stay at
            ' MaxResult rows.
            Assert.Equal(2, ReadShiftJis("Keyword.history").Length)
        Finally
            CloseMain(frm)
        End Try
    End Sub

End Class
