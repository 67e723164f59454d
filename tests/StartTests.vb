''' <summary>
''' Checks start-up and the settings file. The start test writes four keyword rows and two memo rows
''' as Shift_JIS and then starts the form with AutoStart off. It expects only the first two keyword
''' rows: the row with an unparsable date and the row after it are left out. It also expects an http
''' item link shown as https, and timestamps shown as an apostrophe, a two-digit year, month and
''' day, a space, then hour and minute, with seconds dropped. Saving writes XML in which the mail
''' value under the "Shift_JIS" key appears only encoded inside EMail, and reloading into a cleared
''' gSettings restores it. A broken file leaves the defaults: MaxResult 50, AutoStart on, and an
''' empty string for an empty key.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub StartShowsBothHistoriesInOrder()
        NewAppDir()
        WriteSettings(New clsSettings With {.AutoStart = False})
        WriteShiftJis("Keyword.history",
                      "カメラ" & vbTab & "2026/12/01 10:20:30" & vbTab & "http://www.cost-hikaku.com/item/1" & vbTab & "デジカメA" & vbTab,
                      "テレビ" & vbTab & "2026/11/30 09:05:00" & vbTab & vbTab & vbTab,
                      "壊れた行" & vbTab & "not a date" & vbTab & vbTab & vbTab,
                      "読まれない" & vbTab & "2026/11/01 00:00:00" & vbTab & vbTab & vbTab)
        WriteShiftJis("Memo.history", "メモ1" & vbTab & "2026/12/02 08:00:00", "メモ2" & vbTab & "2026/12/01 07:30:00")

        Dim frm As frmMain = StartMain()
        Try
            Assert.False(gSettings.AutoStart)
            Assert.True(frm.Visible)
            Assert.Equal({"カメラ", "テレビ"}, frm.lvwSearch.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Dim row As ListViewItem = frm.lvwSearch.Items(0)
            Assert.Equal("デジカメA", row.SubItems(1).Text)
            Assert.Equal("https://www.cost-hikaku.com/item/1", row.SubItems(2).Text)
            Assert.Equal("'261201 1020", row.SubItems(3).Text)
            Assert.Equal({"メモ1", "メモ2"}, frm.lvwMemo.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
            Assert.Equal("'261201 0730", frm.lvwMemo.Items(1).SubItems(1).Text)
        Finally
            CloseMain(frm)
        End Try
    End Sub

    <Fact>
    Public Sub SettingsRoundTripKeepsValuesAndEncodedMail()
        NewAppDir()
        gSettings = New clsSettings With {.MaxResult = 20, .TopMost = False, .WindowX = 12, .SrchCol3Width = 77}
        gSettings("Shift_JIS") = "山田+taro@example.jp"
        SaveJalnoDorSettings()
        Dim xml As String = File.ReadAllText(AppFile(SETTING_JALNODOR))
        Assert.DoesNotContain("taro", xml)
        Assert.Contains("<EMail>", xml)

        gSettings = Nothing
        GetJalnoDorSettings()
        Assert.Equal(20, gSettings.MaxResult)
        Assert.False(gSettings.TopMost)
        Assert.Equal(12, gSettings.WindowX)
        Assert.Equal(77, gSettings.SrchCol3Width)
        Assert.Equal("山田+taro@example.jp", gSettings("Shift_JIS"))
    End Sub

    <Fact>
    Public Sub UnreadableSettingsFileLeavesTheDefaults()
        NewAppDir()
        File.WriteAllText(AppFile(SETTING_JALNODOR), "<clsSettings><MaxResult>oops")
        GetJalnoDorSettings()
        Assert.Equal(50, gSettings.MaxResult)
        Assert.True(gSettings.AutoStart)
        Assert.Equal("", gSettings(""))
    End Sub

End Class
