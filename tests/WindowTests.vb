''' <summary>
''' Tests window behaviour of frmMain across saving and reloading gSettings. Exiting from the File
''' menu disposes the form, hides the tray icon and saves place, size and column widths for the next
''' start. Closing the window only hides it, and the tray item toggles it. Each setting has a
''' main-menu and a tray-menu twin that must stay checked alike and save at once. Modal dialogs are
''' answered by handlers registered with OnDialog before the click that opens them.
''' </summary>
Public Class WindowTests

    <Fact>
    Public Sub PlaceSizeAndColumnsSurviveExitAndRestart()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        frm.Location = New Point(60, 70)
        frm.Size = New Size(500, 420)
        frm.lvhStdName.Width = 123
        frm.lvhRegDate.Width = 77
        frm.mniFile_Exit.PerformClick()
        ' Pump lets pending messages run, so the exit has finished before disposal and the tray
        ' icon are checked.
        Pump(300)
        Assert.True(frm.IsDisposed)
        Assert.False(frm.TaskIcon.Visible)

        ' gSettings is cleared so the values checked below cannot come from the previous run's
        ' in-memory settings.
        gSettings = Nothing
        frm = StartMain()
        Try
            Assert.Equal(New Point(60, 70), frm.Location)
            Assert.Equal(New Size(500, 420), frm.Size)
            Assert.Equal(123, frm.lvhStdName.Width)
            Assert.Equal(77, frm.lvhRegDate.Width)
            ' A column that was not resized keeps its width of 150.
            Assert.Equal(150, frm.lvhSearchResult.Width)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub CloseBoxHidesToTheTrayAndTheTrayShowsItAgain()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            frm.Close()
            Pump(200)
            ' Close leaves the form alive but hidden.
            Assert.False(frm.IsDisposed)
            Assert.False(frm.Visible)
            frm.mniTask_ChangeWindowState.PerformClick()
            Assert.True(frm.Visible)
            frm.mniTask_ChangeWindowState.PerformClick()
            Assert.False(frm.Visible)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub EachSettingToggleIsSavedWithBothTwinsChecked()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            Dim pairs As Tuple(Of MenuItem, MenuItem, String)() = {
                Tuple.Create(frm.mniSetting_ShowWindow, frm.mniTask_SettingShowWindow, "ShowWindow"),
                Tuple.Create(frm.mniSetting_TopMost, frm.mniTask_SettingTopMost, "TopMost"),
                Tuple.Create(frm.mniSetting_HideMode, frm.mniTask_SettingHideMode, "HideMode"),
                Tuple.Create(frm.mniSetting_AutoStart, frm.mniTask_SettingAutoStart, "AutoStart")}
            For Each pair In pairs
                ' CallByName reads each setting by property name, so one loop covers all four
                ' twins.
                Dim before As Boolean = CallByName(gSettings, pair.Item3, CallType.Get)
                pair.Item1.PerformClick()
                gSettings = Nothing
                ' Reloading from the file proves the click saved the change at once.
                GetJalnoDorSettings()
                Assert.Equal(Not before, CallByName(gSettings, pair.Item3, CallType.Get))
                Assert.Equal(Not before, pair.Item1.Checked)
                Assert.Equal(Not before, pair.Item2.Checked)
                ' Clicking the tray twin flips the value back, so both twins act on the same
                ' setting.
                pair.Item2.PerformClick()
                Assert.Equal(before, CallByName(gSettings, pair.Item3, CallType.Get))
                Assert.Equal(before, pair.Item1.Checked)
            Next
            ' Each setting was toggled twice, so TopMost is back to its start value and the form
            ' must match it.
            Assert.Equal(gSettings.TopMost, frm.TopMost)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub ResultLinesOkTrimsTheHistoryAndCancelChangesNothing()
        NewAppDir()
        ' Twelve history rows, 語1 to 語12, all stamped with the same time.
        WriteShiftJis("Keyword.history", Enumerable.Range(1, 12).Select(Function(i) "語" & i & vbTab & "2026/12/01 10:00:00" & vbTab & vbTab & vbTab).ToArray())
        Dim frm As frmMain = StartMain()
        Try
            Dim shown As Decimal
            ' The handler must be registered before the click because the dialog is modal. It
            ' records the shown value, expected to be the default 50, and then answers 10.
            OnDialog(Of frmInputNumeric)(Sub(dlg)
                                             shown = dlg.numResult.Value
                                             dlg.numResult.Value = 10
                                             dlg.btnOK.PerformClick()
                                         End Sub)
            frm.mniSetting_ResultLines.PerformClick()
            Assert.Equal(50D, shown)
            Assert.Equal(10, gSettings.MaxResult)
            ' Lowering the limit to 10 trims both the list and the file to the first ten rows, so
            ' row 9 is 語10.
            Assert.Equal(10, frm.lvwSearch.Items.Count)
            Assert.Equal("語10", frm.lvwSearch.Items(9).Text)
            Assert.Equal(10, ReadShiftJis("Keyword.history").Length)

            OnDialog(Of frmInputNumeric)(Sub(dlg)
                                             dlg.numResult.Value = 30
                                             dlg.btnCancel.PerformClick()
                                         End Sub)
            frm.mniTask_SettingResultLines.PerformClick()
            gSettings = Nothing
            GetJalnoDorSettings()
            ' After Cancel the reloaded value is still 10, so the entered 30 was not saved.
            Assert.Equal(10, gSettings.MaxResult)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    ''' <summary>
    ''' The answered dialog must hold exactly one TextBox, or Single throws, and its AcceptButton
    ''' must be a Button.
    ''' </summary>
    Private Shared Sub AnswerInputBox(answer As String)
        OnDialog(Of Form)(Sub(dlg)
                              dlg.Controls.OfType(Of TextBox).Single().Text = answer
                              DirectCast(dlg.AcceptButton, Button).PerformClick()
                          End Sub)
    End Sub

    <Fact>
    Public Sub MailAddressIsStoredEncodedAndABlankAnswerChangesNothing()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            AnswerInputBox("taro@example.jp")
            frm.mniSetting_Mail.PerformClick()
            Assert.DoesNotContain("taro", File.ReadAllText(AppFile(SETTING_JALNODOR)))
            gSettings = Nothing
            GetJalnoDorSettings()
            Assert.Equal("taro@example.jp", gSettings("Shift_JIS"))

            AnswerInputBox(" ")
            frm.mniTask_SettingMail.PerformClick()
            ' A blank answer leaves the stored address unchanged.
            Assert.Equal("taro@example.jp", gSettings("Shift_JIS"))
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub HelpShowsTheVersionAndOpensTheHelpPage()
        NewAppDir()
        Dim frm As frmMain = StartMain()
        Try
            Dim version As String = Nothing
            OnDialog(Of frmAbort)(Sub(dlg)
                                      version = dlg.lblVer.Text
                                      dlg.btnHelp.PerformClick()
                                      dlg.btnClose.PerformClick()
                                  End Sub)
            frm.mniHelp.PerformClick()
            ' The label shows "Ver " followed by gVersion, and the help button opened the help
            ' page.
            Assert.Equal("Ver " & gVersion.ToString(), version)
            Assert.True(Opened("https://www.shop-tool.example/software/help.html"))
        Finally
            CloseMain(frm)
        End Try
    End Sub

End Class
