''' <summary>
''' Auto-copy through the clipboard stand-in: each change of the X clipboard reaches the head of
''' the chain as WM_DRAWCLIPBOARD.
''' </summary>
Public Class ClipboardTests

    ''' <summary>Copies text as another program does, through xclip.</summary>
    Friend Shared Sub Copy(text As String, Optional wait As Integer = 700)
        ' xclip reads the new clipboard text from its standard input; writing UTF-8 bytes straight
        ' to the base stream fixes the encoding xclip receives, whatever encoding the
        ' StandardInput writer uses.
        Dim xclip As Process = Process.Start(New ProcessStartInfo("xclip", "-selection clipboard") With {.UseShellExecute = False, .RedirectStandardInput = True})
        Dim bytes As Byte() = System.Text.Encoding.UTF8.GetBytes(text)
        xclip.StandardInput.BaseStream.Write(bytes, 0, bytes.Length)
        ' Closing standard input ends the text so xclip can finish reading, and WaitForExit then
        ' waits for it to return.
        xclip.StandardInput.Close()
        xclip.WaitForExit()
        ' Drives the message loop so the form can handle the clipboard message before the caller
        ' asserts; with wait 0 the loop still runs once (one DoEvents and a 20 ms sleep), for
        ' callers that poll with WaitFor.
        Pump(wait)
    End Sub

    <Fact>
    Public Sub CopiedTextGoesToTheKeywordAndWithCIsSearched()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            ' The CR LF inside the copied text is expected to come out as a single space in
            ' txtKeyword.
            Copy("コピー" & vbCrLf & "した語", 0)
            Assert.True(WaitFor(Function() frm.txtKeyword.Text = "コピー した語"))

            ' With chkCopy checked, a copy also searches: the keyword becomes the newest lvwSearch
            ' row and the last browser URL carries it as an EUC-JP, URL-encoded keyword parameter,
            ' bounded by & on both sides so only the whole value matches.
            frm.chkCopy.Checked = True
            Copy("小説", 0)
            Assert.True(WaitFor(Function() frm.lvwSearch.Items.Count > 0 AndAlso frm.lvwSearch.Items(0).Text = "小説"))
            Assert.Contains("&keyword=" & EucJp("小説") & "&", BrowserLog().Last())
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub StopLeavesTheChainAndShowsTheStoppedIcon()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            ' Kept to compare by reference, since stopping and resuming swap the Icon object
            ' itself.
            Dim runIcon As Icon = frm.Icon
            frm.mniFile_Stop.PerformClick()
            Assert.NotSame(runIcon, frm.Icon)
            Assert.Same(frm.Icon, frm.TaskIcon.Icon)
            Assert.True(frm.mniFile_Stop.Checked)
            Assert.True(frm.mniTask_StopTool.Checked)
            ' Once stopped, the reset timer is off and a copy leaves the keyword empty, so no
            ' clipboard message reaches the form.
            Assert.False(frm.tmResetChain.Enabled)
            Copy("停止中の語")
            Assert.Equal("", frm.txtKeyword.Text)

            ' The task menu item resumes as well, clearing the check on the File menu item.
            frm.mniTask_StopTool.PerformClick()
            Assert.Same(runIcon, frm.Icon)
            Assert.True(frm.tmResetChain.Enabled)
            Assert.False(frm.mniFile_Stop.Checked)
            Copy("再開後の語")
            Assert.Equal("再開後の語", frm.txtKeyword.Text)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub StoppedStartCopiesNothing()
        NewAppDir()
        ' With AutoStart False the form starts stopped: nothing is copied and the reset timer
        ' stays off.
        WriteSettings(New clsSettings With {.AutoStart = False})
        Dim frm As frmMain = StartMain()
        Try
            Copy("起動後の語")
            Assert.Equal("", frm.txtKeyword.Text)
            Assert.False(frm.tmResetChain.Enabled)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub ChainResetDoesNotBringTheClipboardBack()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            Copy("前の語")
            Assert.Equal("前の語", frm.txtKeyword.Text)
            frm.txtKeyword.Text = ""
            ' Calls the timer's protected OnTick to rejoin the chain at once; the keyword must
            ' stay empty, so rejoining does not deliver the current clipboard again, while later
            ' copies still arrive.
            Raise(frm.tmResetChain, "OnTick", EventArgs.Empty)
            Pump(700)
            Assert.Equal("", frm.txtKeyword.Text)
            Copy("後の語")
            Assert.Equal("後の語", frm.txtKeyword.Text)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub TheNoticeOfJoiningAndBlankTextAreSkipped()
        NewAppDir()
        ' Text copied before the form starts is skipped when the form joins the chain, so the
        ' keyword stays empty after 700 ms.
        Copy("起動前の語", 0)
        Dim frm As frmMain = StartMain()
        Try
            Pump(700)
            Assert.Equal("", frm.txtKeyword.Text)
            frm.txtKeyword.Text = "そのまま"
            ' Text of only spaces and a tab leaves the existing keyword untouched.
            Copy(" " & vbTab & " ")
            Assert.Equal("そのまま", frm.txtKeyword.Text)
        Finally
            CloseMain(frm)
        End Try
    End Sub

End Class
