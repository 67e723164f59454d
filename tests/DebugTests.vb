''' <summary>
''' Checks that frmDebugMain takes its size and TopMost from a settings file in its own folder under
''' LocalApplicationData rather than the per-test folder, ignores text already on the clipboard when
''' shown, and shows later copied text with its tab turned into a space; the Finally block deletes
''' that settings file because the folder lies outside the per-test data folder.
''' </summary>
Public Class DebugTests

    <Fact>
    Public Sub DebugWindowReadsItsSettingsAndShowsCopiedText()
        ' frmDebugMain finds its own folder under LocalApplicationData, as mdlMain does.
        NewAppDir()
        gAppDir = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData) & "\Galrolix\JalnoDor"
        Directory.CreateDirectory(gAppDir)
        WriteSettings(New clsSettings With {.Width = 420, .Height = 160, .TopMost = False})
        ClipboardTests.Copy("起動前の語", 0)

        Dim frm As New frmDebugMain
        Try
            frm.Show()
            Pump(700)
            Assert.Equal(New Size(420, 160), frm.Size)
            Assert.False(frm.TopMost)
            Assert.Equal("", frm.lblClipBoard.Text)
            ClipboardTests.Copy("デバッグ" & vbTab & "の語", 0)
            Assert.True(WaitFor(Function() frm.lblClipBoard.Text = "デバッグ の語"))
        Finally
            frm.Close()
            File.Delete(AppFile(SETTING_JALNODOR))
        End Try
    End Sub

End Class
