' Runs a keyword search on the search site and shows its results. btnSearch_Click opens the
' browser on a search URL and records the keyword at the top of the search history list, which is
' rewritten to Keyword.history. It then polls the server until the result files named by pNaviFile
' exist, builds the genre tree from their control lines and loads page 0 of thumbnails through
' AddSearchItem; btnFwd_Click loads later pages from the same server name on demand.
' pSearchImgTbl, imgStdList and the jj counter tie each thumbnail index to its raw record, so
' paging only works after a search has run. Memo history, history menus, genre reselection and the
' comparison and ranking pages reuse pKeyword_bef, pClass_bef and pStdImages.
Option Strict Off
Option Explicit On 

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "定数"
    ''' <summary>
    ''' Two-digit year, month and day, a space, then hours and minutes; both history lists show it
    ''' in their date column with a leading apostrophe.
    ''' </summary>
    Private Const FORMAT_DSPDATE As String = "yyMMdd HHmm"
    ''' <summary>
    ''' When the memo list already holds this many rows, the bottom row is dropped before the new
    ''' one goes on top.
    ''' </summary>
    Private Const MEMO_MAX_RESULT As Integer = 10000            'メモ保存上限
#End Region

#Region "プライベート変数"
    ''' <summary>
    ''' Trimmed keyword of the latest search; btnCostHikaku_Click updates the history row whose text
    ''' equals it.
    ''' </summary>
    Private pKeyword_bef As String
    ''' <summary>
    ''' Genre number sent with the next search, taken from a tree node's Tag by
    ''' tvwSearchClass_AfterSelect; 0 means all genres and is restored after each reselection.
    ''' </summary>
    Private pClass_bef As Integer
    ''' <summary>
    ''' Process kept from Process.Start; it is replaced only when none is kept or the kept one has
    ''' exited.
    ''' </summary>
    Private ProcBrowser As Process

    ''' <summary>
    ''' Tree size changes are copied into gSettings only while this is True.
    ''' </summary>
    Private pInitialize As Boolean
    ''' <summary>
    ''' True for the whole of btnSearch_Click, so the AfterSelect raised while the tree is rebuilt
    ''' does not start a second search.
    ''' </summary>
    Private pSearchBtn As Boolean                               '検索ボタン押下中

    ''' <summary>
    ''' Maps an item URL to the PNG path of its saved standard image; the history writers and the
    ''' hover preview read it, btnCostHikaku_Click fills it.
    ''' </summary>
    Private pStdImages As SortedList

    ''' <summary>
    ''' Name under which the server publishes this search's result files: gMacAddress, a hyphen and
    ''' the current time to milliseconds; paging reuses it.
    ''' </summary>
    Private pNaviFile As String

    ''' <summary>
    ''' One SortedList per result page, index = page - 1, mapping a thumbnail index in imgStdList to
    ''' the raw TSV record; an entry of Nothing is a page not yet downloaded.
    ''' </summary>
    Private pSearchImgTbl() As SortedList                       '検索結果参照表
#End Region

#Region "コントロール"
    Friend WithEvents txtKeyword As clsExtTextBox
    Friend WithEvents lvwMemo As System.Windows.Forms.ListView
    Friend WithEvents tabHistory As System.Windows.Forms.TabControl
#End Region

#Region "検索ボタン：押下"
    ''' <summary>
    ''' Order of work: open the browser, save history, clear the image folder, wait for the result
    ''' files, then rebuild tree and page 0; each stage logs and rethrows, so a failed stage skips
    ''' all later ones.
    ''' </summary>
    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click, mniTask_Search.Click

        Try
            ' The Finally block restores the cursor and clears pSearchBtn on every exit, including
            ' the early Exit Sub lines.
            Me.Cursor = Cursors.WaitCursor

            '検索動作開始
            pSearchBtn = True

            'キーワード未入力
            If txtKeyword.Text.Trim = "" Then
                ' A blank keyword returns before the tab switch, leaving lists and files
                ' unchanged.
                Exit Sub
            End If

            '検索結果表示
            If tabHistory.SelectedIndex <> 0 Then
                ' The switch comes before the URL test, so an http keyword still brings the
                ' results tab forward.
                tabHistory.SelectedIndex = 0
            End If

            'URL検索は対象外
            If txtKeyword.Text.IndexOf("http") = 0 Then
                ' Only a keyword whose first characters are "http" stops here; one with "http"
                ' later in the text is searched.
                Exit Sub
            End If

            '検索キーワード/ジャンル保持
            pKeyword_bef = txtKeyword.Text.Trim
            ' The time part uses the pattern yyyyMMddHHmmss.fff, so two searches differ unless
            ' they start within the same millisecond.
            pNaviFile = gMacAddress & "-" & Format(Now, "yyyyMMddHHmmss.fff")

            'URL取得
            Dim WebUrl As String
            ' Keyword, navi name and version are converted to EUC-JP bytes before URL encoding;
            ' Str gives a positive number a leading space, which Trim removes, so genre 12 becomes
            ' "12", and version Major 2 Minor 5 becomes "2.5".
            WebUrl = "https://www.shopfinder.example/search/DstItemSearch.php?kind=6"
            WebUrl &= "&category=" & Trim(Str(pClass_bef))
            WebUrl &= "&keyword=" & System.Web.HttpUtility.UrlEncode(System.Text.Encoding.GetEncoding("EUC-JP").GetBytes(pKeyword_bef))
            WebUrl &= "&navi=" & System.Web.HttpUtility.UrlEncode(System.Text.Encoding.GetEncoding("EUC-JP").GetBytes(pNaviFile))
            WebUrl &= "&ver=" & System.Web.HttpUtility.UrlEncode(System.Text.Encoding.GetEncoding("EUC-JP").GetBytes(Trim(Str(gVersion.Major)) & "." & Trim(Str(gVersion.Minor))))

            Try

                '検索サイトオープン
                Try

                    'ブラウザなし→開く
                    '      終了済み→開く
                    'ブラウザあり→Tabページで表示
                    If ProcBrowser Is Nothing Then
                        ' No kept process or an exited one: start the URL and keep the new
                        ' process.
                        ProcBrowser = Process.Start(WebUrl)
                    Else
                        If ProcBrowser.HasExited = True Then
                            ProcBrowser = Process.Start(WebUrl)
                        Else
                            ' While the kept process still runs, the URL is started again and
                            ' ProcBrowser stays unchanged.
                            Process.Start(WebUrl)
                        End If
                    End If

                Catch ex As Exception
                    Call PrintLog("[btnSearch_Click] Browser open error. " & vbCrLf & ex.ToString())
                    ' Rethrowing ends the search in the outer handler, so a browser failure also
                    ' skips saving history and loading results.
                    Throw ex
                End Try

                '検索結果保存
                Try

                    '同じキーワードがある場合削除
                    Dim kCache As String = ""
                    Dim aCache As String = ""
                    ' Only the first row with the same keyword is removed; its item name (SubItems
                    ' 1) and URL (SubItems 2) carry over to the new top row.
                    For Each wLvwItem As ListViewItem In lvwSearch.Items
                        If wLvwItem.Text.Trim = pKeyword_bef Then
                            kCache = wLvwItem.SubItems(1).Text
                            aCache = wLvwItem.SubItems(2).Text
                            lvwSearch.Items.Remove(wLvwItem)
                            Exit For
                        End If
                    Next wLvwItem
                    ' With MaxResult 50 and 50 rows, the bottom row goes first, so the list is
                    ' back to 50 after the insert.
                    If lvwSearch.Items.Count >= gSettings.MaxResult Then
                        lvwSearch.Items.RemoveAt(lvwSearch.Items.Count - 1)
                    End If

                    ' Row layout: Text keyword, Tag search time, SubItems 1 item name, 2 item URL,
                    ' 3 display date.
                    Dim wNewItem As System.Windows.Forms.ListViewItem = lvwSearch.Items.Insert(0, pKeyword_bef)
                    wNewItem.Tag = Now()
                    wNewItem.SubItems.Add(kCache)
                    wNewItem.SubItems.Add(aCache)
                    wNewItem.SubItems.Add("'" & Format(Now(), FORMAT_DSPDATE))

                    ' A carried URL that starts with the search site's search path colours the
                    ' row.
                    If aCache.IndexOf("https://www.shopfinder.example/search/") = 0 Then
                        wNewItem.BackColor = Color.LemonChiffon
                    End If
                    wNewItem = Nothing

                    '検索履歴ファイル保存
                    Dim strHistoryFile As String = gAppDir & "\Keyword.history"
                    ' Rewrites the whole file in Shift_JIS with columns keyword, time, URL, name,
                    ' standard image path, so URL comes before name; errors while writing rows are
                    ' swallowed, and only opening the file reaches the outer Catch.
                    Dim oWriter As New IO.StreamWriter(strHistoryFile, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    Try

                        For Each wLvwItem As ListViewItem In lvwSearch.Items
                            Dim wStd As String = ""
                            ' A row whose URL has no saved image writes an empty fifth column.
                            If pStdImages(wLvwItem.SubItems(2).Text) IsNot Nothing Then
                                wStd = CStr(pStdImages(wLvwItem.SubItems(2).Text))
                            End If
                            oWriter.WriteLine(wLvwItem.Text & (vbTab) & wLvwItem.Tag & (vbTab) & wLvwItem.SubItems(2).Text & (vbTab) & wLvwItem.SubItems(1).Text & (vbTab) & wStd)
                        Next wLvwItem

                    Catch ex As Exception

                    Finally
                        oWriter.Close()

                    End Try

                Catch ex As Exception
                    Call PrintLog("[btnSearch_Click] History save error. " & vbCrLf & ex.ToString())
                    Throw ex
                End Try

                'キーワード検索の検索結果(NAVIファイル)が生成されるまで待つ
                Dim strEndFile As String
                Dim strTsvFile As String
                ' The .end file marks the results as complete; the .tsv URL is the same name with
                ' its extension changed.
                strEndFile = "https://www.shopfinder.example/navi/" & pNaviFile & ".end"
                strTsvFile = strEndFile.Replace(".end", ".tsv")

                ' gAppDir may or may not end in a backslash, so one is added only when missing
                ' before "image".
                Dim strFldr As String = gAppDir
                If Strings.Right(strFldr, 1) <> "\" Then strFldr = strFldr & "\"
                strFldr = strFldr & "image"

                Try
                    ' The folder is created when absent, otherwise emptied; a file that cannot be
                    ' deleted is logged and left, and AddSearchItem later overwrites it by name.
                    If System.IO.Directory.Exists(strFldr) = False Then
                        System.IO.Directory.CreateDirectory(strFldr)
                    Else
                        For Each wImageFile As String In System.IO.Directory.GetFiles(strFldr)
                            Try
                                System.IO.File.Delete(wImageFile)
                            Catch ex2 As Exception
                                PrintLog(ex2.ToString())
                            End Try
                        Next
                    End If
                Catch ex As Exception
                    Call PrintLog("[btnSearch_Click] Folder create error. " & vbCrLf & ex.ToString())
                    Throw ex
                End Try

                Try
                    ' One WebClient serves the polling and every thumbnail download of page 0.
                    Dim wWebClient As New Net.WebClient
                    Dim ii, jj As Integer
                    ' Up to 30 tries with a 2 second sleep before each, about 60 seconds on the UI
                    ' thread at most; if no try succeeds, the previous tree and thumbnails stay on
                    ' screen.
                    For ii = 1 To 30
                        Threading.Thread.Sleep(2000)
                        Try
                            '.endファイル読込
                            wWebClient.DownloadData(strEndFile)

                            'keyword.in読込
                            Dim bfTsv() As Byte = wWebClient.DownloadData(strTsvFile)

                            '標準:画像ファイル取得
                            Dim sTsv As String = System.Text.Encoding.GetEncoding("EUC-JP").GetString(bfTsv)

                            ' Results are cleared only after both downloads succeed; the page
                            ' table restarts with page 0 alone and the file counter restarts at 0.
                            pSearchImgTbl = {New SortedList}
                            jj = 0
                            imgStdList.Images.Clear()
                            lvwSearchImages.Items.Clear()
                            tvwSearchClass.Nodes.Clear()
                            ' The tree remembers the keyword it was built for, so a later genre
                            ' click searches that keyword again even if the text box changed.
                            tvwSearchClass.Tag = pKeyword_bef
                            Dim wHaveNode As TreeNode
                            ' Root node for all genres, Tag 0, which btnRanking_Click passes on as
                            ' genre 0.
                            Dim wRoot As TreeNode = tvwSearchClass.Nodes.Add("全てのジャンル")
                            wRoot.ImageIndex = 0
                            wRoot.SelectedImageIndex = 1
                            wRoot.Tag = 0
                            wRoot = Nothing

                            ' Records with exactly 6 tab fields are items; every other line is a
                            ' control line handled in the branch below.
                            For Each sRec As String In sTsv.Replace(vbCr, "").Split(CChar(vbLf)) 'performanceの関係でこうするらしい。
                                Dim ss() As String = sRec.Split(vbTab)
                                If ss.Length <> 6 Then
                                    ' "PAGE:3" resizes the table to indices 0 to 2, keeping page
                                    ' 0; the new entries stay Nothing until btnFwd_Click loads
                                    ' them.
                                    If ss(0).Length > 5 AndAlso ss(0).Substring(0, 5) = "PAGE:" Then
                                        Dim wPage As Integer = Val(ss(0).Substring(5))
                                        ReDim Preserve pSearchImgTbl(wPage - 1)
                                    ElseIf ss(0).Length > 5 AndAlso ss(0).Substring(0, 5) = "CATE:" Then
                                        If Val(ss(0).Substring(5)) = 0 Then Continue For
                                        Dim wNode As TreeNode
                                        ' The first genre goes at top level beside the root; later
                                        ' genres go under the last node whose kind was not "chi".
                                        If wHaveNode Is Nothing Then
                                            wNode = tvwSearchClass.Nodes.Add(ss(1))
                                        Else
                                            wNode = wHaveNode.Nodes.Add(ss(1))
                                        End If
                                        If ss(2) <> "chi" Then wHaveNode = wNode
                                        With wNode
                                            ' Kind "par" gets image 2, every other kind image 0;
                                            ' the Tag keeps the id as text.
                                            If ss(2) <> "par" Then
                                                .ImageIndex = 0
                                            Else
                                                .ImageIndex = 2
                                            End If
                                            .SelectedImageIndex = 1
                                            .Tag = ss(0).Substring(5)
                                        End With
                                        ' The node marked "cur" is selected only when a specific
                                        ' genre was requested; pSearchBtn keeps that selection
                                        ' from searching again.
                                        If ss(2) = "cur" Then
                                            If pClass_bef > 0 Then
                                                tvwSearchClass.SelectedNode = wNode
                                            End If
                                        End If
                                    Else
                                        ' Any other line, including an empty one, ends parsing:
                                        ' the last parent is expanded and the root is selected
                                        ' with genre 0 when no node was selected, so records after
                                        ' that line are not read.
                                        If wHaveNode IsNot Nothing Then wHaveNode.ExpandAll()

                                        'ツリー選択が行われなかった場合、全カテゴリを選択
                                        If tvwSearchClass.SelectedNode IsNot Nothing Then
                                            Exit For
                                        Else
                                            tvwSearchClass.SelectedNode = tvwSearchClass.Nodes(0)
                                            pClass_bef = 0
                                            Exit For
                                        End If
                                    End If

                                    Continue For

                                End If

                                ' The file counter jj advances inside AddSearchItem, keeping image
                                ' file names and thumbnail indices in step.
                                AddSearchItem(sRec, 0, strFldr, jj, wWebClient)

                            Next sRec

                            ' Paging starts at page 1; forward is enabled only when a PAGE line
                            ' made more than one page.
                            txtPage.Text = 1
                            pnlPages.Enabled = False
                            btnPrev.Enabled = False
                            btnFwd.Enabled = False
                            If pSearchImgTbl.Length > 1 Then
                                pnlPages.Enabled = True
                                btnFwd.Enabled = True
                            End If

                            ' Success ends the polling loop.
                            Exit For

                        Catch ex2 As Exception
                            ' An error whose message contains "404" past its first character leads
                            ' to another try; any other error leaves the loop and ends the search.
                            If ex2.Message.IndexOf("404") <= 0 Then Throw ex2
                        End Try
                    Next

                Catch ex As Exception
                    Call PrintLog("[btnSearch_Click] Image download error. " & vbCrLf & ex.ToString())
                    Throw ex
                End Try

            Catch ex As Exception
                ' Passes the stage error to the handler below, which logs it and ends the search
                ' quietly.
                Throw ex
            End Try

            Return
        Catch ex As Exception
            ' The search ends here on any stage failure, with the message logged and no error
            ' shown.
            Call PrintLog("btnSearch_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            Return
        Finally

            '検索動作終了
            pSearchBtn = False
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "検索結果：商品"
    ''' <summary>
    ''' Adds one item row of a result file to page iPage: the thumbnail joins imgStdList, the raw
    ''' record goes into pSearchImgTbl(iPage) and the item is shown in the image list.
    ''' </summary>
    Private Sub AddSearchItem(ByVal sRec As String, ByVal iPage As Integer, ByVal strFldr As String, ByRef jj As Integer, ByVal wWebClient As Net.WebClient)
        ' Field use: ss(0) item id, ss(1) item link, ss(2) image URL, ss(3) item name; ss is
        ' changed locally, while sRec is stored unchanged.
        Dim ss() As String = sRec.Split(vbTab)

        ' Relative image paths get the search host prefixed; a blank
        ' image path becomes the placeholder image.
        If ss(2).Trim = "" Then
            ss(2) = "/imgs/no_image.gif"
        End If
        If ss(2).IndexOf("http") < 0 Then
            ss(2) = "https://www.shopfinder.example" & ss(2)
        End If

        Try
            ' jj 7 gives Std00007.imag in the image folder; jj is ByRef, so the caller's counter
            ' moves on only after a successful add.
            Dim wFile As String = strFldr & "\" & "Std" & Format(jj, "00000") & ".imag"
            Dim wErrFlag As Boolean = False
            Dim wImage, wThumbnail As Image
            ' The first failed download or load is logged and retried with the placeholder image;
            ' a second failure rethrows, failing the whole search or page load.
            Do
                Try
                    Call wWebClient.DownloadFile(ss(2), wFile)
                    wImage = Image.FromFile(wFile)
                    Exit Do
                Catch ex3 As Exception
                    Call PrintLog(ex3.ToString())
                    If wErrFlag Then
                        Throw ex3
                    Else
                        wErrFlag = True
                        ss(2) = "https://www.shopfinder.example/imgs/no_image.gif"
                    End If
                End Try
            Loop
            ' The thumbnail takes the size of imgStdList's images, so the stamp below is drawn on
            ' the scaled copy.
            wThumbnail = Me.createThumbnail(wImage, imgStdList.ImageSize.Width, imgStdList.ImageSize.Height)

            'Stamp合成
            Dim wIdxStamp As Integer = -1
            Dim g As Graphics
            Try
                ' Image host substrings choose stamp 1, 2 or 0; any other host, including the
                ' placeholder, keeps -1 and gets no stamp.
                If ss(2).IndexOf("yimg.jp") >= 0 Then                  'ヤフー
                    wIdxStamp = 1
                ElseIf ss(2).IndexOf("rakuten.co.jp") >= 0 Then        '楽天
                    wIdxStamp = 2
                ElseIf ss(2).IndexOf("amazon.com") >= 0 Then           'Amazon
                    wIdxStamp = 0
                End If

                If wIdxStamp >= 0 Then

                    Dim wAtt As New Imaging.ImageAttributes
                    ' Stamp 0 treats near-white (230 to 255) as transparent, the others near-black
                    ' (0 to 25); the stamp is drawn at the top-left corner at imgStamp's size.
                    If wIdxStamp = 0 Then
                        wAtt.SetColorKey(Color.FromArgb(230, 230, 230), Color.FromArgb(255, 255, 255))
                    Else
                        wAtt.SetColorKey(Color.FromArgb(0, 0, 0), Color.FromArgb(25, 25, 25))
                    End If
                    Dim wStamp As Image = imgStamp.Images(wIdxStamp)


                    g = Graphics.FromImage(wThumbnail)
                    Dim rect As New Rectangle(0, 0, imgStamp.ImageSize.Width, imgStamp.ImageSize.Height)
                    g.DrawImage(wStamp, rect, 0, 0, imgStamp.ImageSize.Width, imgStamp.ImageSize.Height, GraphicsUnit.Pixel, wAtt)
                End If
            Catch ex2 As Exception
            End Try

            '標準リストに表示
            imgStdList.Images.Add(wThumbnail)
            ' One index ties the ImageList entry, the list view item's
            ' image and the key in pSearchImgTbl(iPage), which keeps the raw
            ' TSV record. The search's own file fills page 0.
            Dim idxStd As Integer = imgStdList.Images.Count - 1
            ' idxStd grows with every image added, so keys do not repeat, and a later page's
            ' entries continue from where earlier pages stopped.
            pSearchImgTbl(iPage).Add(idxStd, sRec)

            '画像リストに登録
            ShowSearchItem(idxStd, sRec)
            ' The counter advances only after the thumbnail and record are stored.
            jj = jj + 1

            'オブジェクトの解放
            wImage.Dispose()
            wThumbnail.Dispose()
            ' g exists only when a stamp was drawn, so it is disposed only in that case.
            If wIdxStamp >= 0 And Not (g Is Nothing) Then
                g.Dispose()
            End If

        Catch ex As Exception
            Throw ex
        End Try
    End Sub

    ''' <summary>
    ''' Shows one item record of pSearchImgTbl in the image list, with the thumbnail idxStd.
    ''' </summary>
    Private Sub ShowSearchItem(ByVal idxStd As Integer, ByVal sRec As String)
        ' Gets the fields from the stored raw record again, so the link prefixing below runs each
        ' time a page is shown.
        Dim ss() As String = sRec.Split(vbTab)

        ' Relative item links get the search host prefixed.
        If ss(1).IndexOf("http") < 0 Then
            ss(1) = "https://www.shopfinder.example" & ss(1)
        End If

        '画像リストに登録
        Dim wLvwImg As ListViewItem = lvwSearchImages.Items.Add(ss(3), idxStd)
        ' btnCostHikaku_Click opens this Tag as the item's URL.
        wLvwImg.Tag = ss(1)

        ' Only ids exactly 16 characters long that begin with "BST" are coloured.
        If ss(0).Length = 16 AndAlso ss(0).Substring(0, 3) = "BST" Then
            wLvwImg.BackColor = Color.LemonChiffon
        End If
        wLvwImg = Nothing
    End Sub
#End Region

#Region "ページ：移動"
    ''' <summary>
    ''' Moves the image list one page forward or back. A page not read yet is read from the
    ''' server's result file N_p.tsv, which the search left there.
    ''' </summary>
    Private Sub btnFwd_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnFwd.Click, btnPrev.Click
        Try
            Me.Cursor = Cursors.WaitCursor

            ' Prev subtracts one and the other button adds one; from page 2, Prev gives 1, and any
            ' page outside 1 to the table length returns before the list is cleared.
            Dim wPage As Integer = Val(txtPage.Text) + IIf(sender Is btnPrev, -1, 1)
            If wPage < 1 Or wPage > pSearchImgTbl.Length Then Exit Sub

            lvwSearchImages.Items.Clear()
            ' Page 3 reads the navi name with "_3.tsv"; the table is created before the download,
            ' so later visits take the stored branch.
            If pSearchImgTbl(wPage - 1) Is Nothing Then
                '未取得のページ：検索結果(NAVIファイル)を読み込む
                pSearchImgTbl(wPage - 1) = New SortedList
                Dim wWebClient As New Net.WebClient
                Dim bfTsv() As Byte = wWebClient.DownloadData("https://www.shopfinder.example/navi/" & pNaviFile & "_" & wPage & ".tsv")
                ' Numbering continues from the thumbnails already held, so file names and keys do
                ' not clash with earlier pages; control lines are skipped because only 6-field
                ' records are added.
                Dim jj As Integer = imgStdList.Images.Count
                For Each sRec As String In System.Text.Encoding.GetEncoding("EUC-JP").GetString(bfTsv).Replace(vbCr, "").Split(CChar(vbLf))
                    If sRec.Split(vbTab).Length = 6 Then AddSearchItem(sRec, wPage - 1, gAppDir & "\image", jj, wWebClient)
                Next sRec
            Else
                ' A page already read is shown again from its stored records in key order without
                ' downloading.
                For Each wEntry As DictionaryEntry In pSearchImgTbl(wPage - 1)
                    ShowSearchItem(wEntry.Key, wEntry.Value)
                Next wEntry
            End If

            txtPage.Text = wPage
            ' Prev is enabled above page 1 and forward below the last page.
            btnPrev.Enabled = wPage > 1
            btnFwd.Enabled = wPage < pSearchImgTbl.Length
        Catch ex As Exception
            Call PrintLog("btnFwd_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        Finally
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "メモ保存：押下"
    ''' <summary>
    ''' Adds the keyword to the top of the memo list and rewrites Memo.history; the search history
    ''' is left as it is.
    ''' </summary>
    Private Sub btnMemo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnMemo.Click, mniTask_Memo.Click

        Try
            Me.Cursor = Cursors.WaitCursor

            'キーワード未入力
            If txtKeyword.Text.Trim = "" Then
                ' A blank keyword returns before the tab switch.
                Exit Sub
            End If

            'MEMO履歴表示
            If tabHistory.SelectedIndex <> 1 Then
                ' Tab 1 holds the memo list.
                tabHistory.SelectedIndex = 1
            End If

            '前回と同じキーワードは保存しない
            Dim blSave As Boolean = True
            If lvwMemo.Items.Count > 0 Then
                ' Only the top row is compared, so a keyword repeated further down is added again.
                If lvwMemo.Items(0).Text = txtKeyword.Text.Trim Then
                    blSave = False
                End If
            End If

            If blSave = True Then
                '検索結果登録
                If lvwMemo.Items.Count >= MEMO_MAX_RESULT Then
                    lvwMemo.Items.RemoveAt(lvwMemo.Items.Count - 1)
                End If

                Dim wNewItem As ListViewItem = lvwMemo.Items.Insert(0, txtKeyword.Text.Trim)
                wNewItem.Tag = Now()
                wNewItem.SubItems.Add("'" & Format(Now(), FORMAT_DSPDATE))
                wNewItem = Nothing

                'MERMO検索履歴ファイル保存
                Dim strHistoryFile As String = gAppDir & "\Memo.history"
                ' Memo.history holds keyword and time per row in Shift_JIS; errors while writing
                ' rows are swallowed and the file is closed.
                Dim oWriter As New IO.StreamWriter(strHistoryFile, False, System.Text.Encoding.GetEncoding("Shift_JIS"))
                Try

                    For Each wLvwItem As ListViewItem In lvwMemo.Items
                        oWriter.WriteLine(wLvwItem.Text & (vbTab) & wLvwItem.Tag)
                    Next wLvwItem

                Catch ex As Exception

                Finally
                    oWriter.Close()

                End Try

            End If

            'MEMOに登録した場合：検索には登録しない
            'ただし、直前の検索結果がMEMOに登録したキーワードの場合、検索結果をクリアする
            If 0 And lvwSearch.Items.Count > 0 Then

                If lvwSearch.Items(0).SubItems(2).Text = txtKeyword.Text.Trim Then
                    lvwSearch.Items(0).SubItems(1).Text = ""
                    lvwSearch.Items(0).SubItems(2).Text = ""

                    '検索履歴ファイル保存
                    Dim strHistoryFile As String = gAppDir & "\Keyword.history"
                    Dim oWriter As New IO.StreamWriter(strHistoryFile, False, System.Text.Encoding.GetEncoding("Shift_JIS"))

                    Try

                        For Each wLvwItem As ListViewItem In lvwSearch.Items
                            Dim wStd As String = ""
                            If pStdImages(wLvwItem.SubItems(2).Text) IsNot Nothing Then
                                wStd = CStr(pStdImages(wLvwItem.SubItems(2).Text))
                            End If
                            oWriter.WriteLine(wLvwItem.Text & (vbTab) & wLvwItem.Tag & (vbTab) & wLvwItem.SubItems(2).Text & (vbTab) & wLvwItem.SubItems(1).Text & (vbTab) & wStd)
                        Next wLvwItem

                    Catch ex As Exception

                    Finally
                        oWriter.Close()

                    End Try

                    pKeyword_bef = lvwSearch.Items(0).Text
                End If

            End If

            Return
        Catch ex As Exception
            Call PrintLog("btnMemo_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            Return
        Finally
            '検索動作終了
            Me.Cursor = Cursors.Default
        End Try
    End Sub
#End Region

#Region "ジャンル：選択"
    ''' <summary>
    ''' Re-runs the tree's keyword search within the clicked genre; selections made during a search
    ''' are ignored, and pClass_bef goes back to 0 so the next button search covers all genres.
    ''' </summary>
    Private Sub tvwSearchClass_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvwSearchClass.AfterSelect
        Try
            If Me.pSearchBtn Then Exit Sub
            pClass_bef = e.Node.Tag
            txtKeyword.Text = tvwSearchClass.Tag
            btnSearch_Click(sender, e)
            pClass_bef = 0
        Catch ex As Exception
        End Try
    End Sub
#End Region

#Region "履歴"
    ''' <summary>
    ''' 検索履歴ファイル保存：btnSearch_Click と同じ5列(キーワード, 日時, URL, 名称, 標準画像)
    ''' </summary>
    Private Sub SaveKeywordHistory()
        ' Same five columns as the writer inside btnSearch_Click, but write errors reach the
        ' caller, with the file still closed.
        Dim oWriter As New IO.StreamWriter(gAppDir & "\Keyword.history", False, System.Text.Encoding.GetEncoding("Shift_JIS"))
        Try
            For Each wLvwItem As ListViewItem In lvwSearch.Items
                Dim wStd As String = ""
                If pStdImages(wLvwItem.SubItems(2).Text) IsNot Nothing Then
                    wStd = CStr(pStdImages(wLvwItem.SubItems(2).Text))
                End If
                oWriter.WriteLine(wLvwItem.Text & (vbTab) & wLvwItem.Tag & (vbTab) & wLvwItem.SubItems(2).Text & (vbTab) & wLvwItem.SubItems(1).Text & (vbTab) & wStd)
            Next wLvwItem
        Finally
            oWriter.Close()
        End Try
    End Sub

    ''' <summary>
    ''' The history lists share the context menu; SourceControl is the list it was opened on.
    ''' </summary>
    Private Sub mniHistory_Memo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniHistory_Memo.Click
        Try
            ' The menu reports the list it was opened on, so one handler serves both history
            ' lists.
            Dim lvw As ListView = mnuHistory.SourceControl
            If lvw.SelectedItems.Count = 0 Then Exit Sub
            ' The chosen keyword replaces the text box before btnMemo_Click reads it.
            txtKeyword.Text = lvw.SelectedItems(0).Text
            btnMemo_Click(sender, e)
        Catch ex As Exception
            Call PrintLog("mniHistory_Memo_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Deletes the checked rows, or the selected row when none is checked, and rewrites the file.
    ''' </summary>
    Private Sub mniHistory_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniHistory_Delete.Click
        Try
            Dim lvw As ListView = mnuHistory.SourceControl
            ' The rows are copied before removal so the list being changed is not the one
            ' iterated; checked rows take priority over the selection.
            Dim wItems As New ArrayList(lvw.CheckedItems)
            If wItems.Count = 0 Then wItems.AddRange(lvw.SelectedItems)
            For Each wLvwItem As ListViewItem In wItems
                lvw.Items.Remove(wLvwItem)
            Next wLvwItem

            ' Any list other than lvwSearch is saved as the memo list from lvwMemo.
            If lvw Is lvwSearch Then
                SaveKeywordHistory()
            Else
                'MEMO履歴ファイル保存
                Dim oWriter As New IO.StreamWriter(gAppDir & "\Memo.history", False, System.Text.Encoding.GetEncoding("Shift_JIS"))
                Try
                    For Each wLvwItem As ListViewItem In lvwMemo.Items
                        oWriter.WriteLine(wLvwItem.Text & (vbTab) & wLvwItem.Tag)
                    Next wLvwItem
                Finally
                    oWriter.Close()
                End Try
            End If
        Catch ex As Exception
            Call PrintLog("mniHistory_Delete_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' ダハナビ：選択した商品を開き、直前の検索キーワードの履歴に名称・URL・標準画像を記録する
    ''' </summary>
    Private Sub btnCostHikaku_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCostHikaku.Click
        ' Opens the selected thumbnail's item and records its name, URL and a saved copy of its
        ' thumbnail on the history row of the latest search.
        Try
            If lvwSearchImages.SelectedItems.Count = 0 Then
                ' With no thumbnail selected, only the COST_HIKAKU page opens and history is
                ' unchanged.
                Process.Start(COST_HIKAKU)
                Exit Sub
            End If

            Dim wLvwImg As ListViewItem = lvwSearchImages.SelectedItems(0)
            Dim wUrl As String = wLvwImg.Tag
            Process.Start(wUrl)

            For Each wLvwItem As ListViewItem In lvwSearch.Items
                ' Only the first row whose text equals pKeyword_bef is updated; when none matches,
                ' the file is still rewritten.
                If wLvwItem.Text = pKeyword_bef Then
                    wLvwItem.SubItems(1).Text = wLvwImg.Text
                    wLvwItem.SubItems(2).Text = wUrl

                    ' The image folder is emptied by each search, so the standard image is kept
                    ' beside the history file.
                    Dim wFile As String = gAppDir & "\Std" & Format(Now, "yyyyMMddHHmmssfff") & ".png"
                    ' The name carries a millisecond timestamp, so each save makes a new file;
                    ' rows with the same URL share the latest path through pStdImages.
                    imgStdList.Images(wLvwImg.ImageIndex).Save(wFile, Imaging.ImageFormat.Png)
                    pStdImages(wUrl) = wFile
                    Exit For
                End If
            Next wLvwItem

            SaveKeywordHistory()
        Catch ex As Exception
            Call PrintLog("btnCostHikaku_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Shows the standard image of the row under the pointer beside it; pStdImage holds the URL
    ''' whose image is shown, so moving within the row does not load it again.
    ''' </summary>
    Private Sub lvwSearch_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvwSearch.MouseMove
        Try
            ' No row under the pointer, or a row without a saved image, goes to common_MouseMove
            ' instead.
            Dim wLvwItem As ListViewItem = lvwSearch.GetItemAt(e.X, e.Y)
            If wLvwItem Is Nothing OrElse pStdImages(wLvwItem.SubItems(2).Text) Is Nothing Then
                common_MouseMove(sender, e)
                Exit Sub
            End If

            Dim wUrl As String = wLvwItem.SubItems(2).Text
            If pStdImage <> wUrl Then
                ' The file is loaded only when the pointer reaches a row with a different URL.
                picStdImage.Image = Image.FromFile(pStdImages(wUrl))
                pStdImage = wUrl
            End If
            ' The preview sits 16 pixels right of and below the pointer, in form coordinates.
            picStdImage.Location = New Point(lvwSearch.Left + e.X + 16, lvwSearch.Top + e.Y + 16)
            picStdImage.Visible = True
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' 売れ筋：ツリーで選択したジャンルのランキングを開く(全てのジャンル・未選択は 0)
    ''' </summary>
    Private Sub btnRanking_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRanking.Click
        Try
            Dim wClass As String = "0"
            ' The root's Tag is the number 0 and other nodes hold the id text, so either gives the
            ' category parameter.
            If tvwSearchClass.SelectedNode IsNot Nothing Then wClass = tvwSearchClass.SelectedNode.Tag
            Process.Start("https://www.shopfinder.example/ranking/?category=" & wClass)
        Catch ex As Exception
            Call PrintLog("btnRanking_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' 仕様の対比：チェックした商品(URL のある行)が2つ以上なら対比ページを開く
    ''' </summary>
    Private Sub btnSpecComp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSpecComp.Click, mniHistory_SpecComp.Click
        Try
            ' The first URL follows "?" and later ones "&"; three checked rows of which two have a
            ' URL give two parameters.
            Dim wUrl As String = COST_HIKAKU & "/compare.html"
            Dim wCount As Integer = 0
            For Each wLvwItem As ListViewItem In lvwSearch.CheckedItems
                If wLvwItem.SubItems(2).Text <> "" Then
                    wUrl &= IIf(wCount = 0, "?", "&") & "url=" & System.Web.HttpUtility.UrlEncode(System.Text.Encoding.GetEncoding("EUC-JP").GetBytes(wLvwItem.SubItems(2).Text))
                    wCount += 1
                End If
            Next wLvwItem

            ' Fewer than two URLs shows the notice; closing it with Abort also opens the help
            ' page.
            If wCount < 2 Then
                Dim frm As New frmNotSelect
                frm.lblMsg.Text = "仕様を対比する商品を２つ以上チェックしてください。"
                If frm.ShowDialog(Me) = DialogResult.Abort Then
                    Process.Start("https://www.shop-tool.example/software/help.html")
                End If
                frm.Dispose()
            Else
                Process.Start(wUrl)
            End If
        Catch ex As Exception
            Call PrintLog("btnSpecComp_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "ユーザー操作"
    Private Sub tvwSearchClass_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tvwSearchClass.SizeChanged
        Try
            If Not pInitialize Then Exit Sub
            ' Layout values are stored only after initialization, so resizes made while the form
            ' is set up are not saved.
            gSettings.ClassTreeW = Me.pnlImages.Width
            gSettings.ClassTreeH = Me.tvwSearchClass.Height
        Catch ex As Exception
        End Try
    End Sub

    Private Sub tvwSearchClass_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvwSearchClass.MouseMove
        Try
            ' Moving onto the tree hides the preview shown by lvwSearch_MouseMove.
            If picStdImage.Visible Then
                picStdImage.Visible = False
            End If
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
