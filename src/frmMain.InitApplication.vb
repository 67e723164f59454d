' Sets up the main form at startup and provides two display helpers. InitApplication applies the
' saved layout sizes and starts the reset timer. It then prunes old log and clipboard-history
' files and loads the keyword and memo history files into their list views. After that it decides
' whether the window is visible, registers the program for auto-start in hide mode, and records
' the MAC address of the first IP-enabled network adapter. createThumbnail scales an image to fit
' a fixed box, and the shared MouseMove handler hides the preview picture when the pointer moves
' over the listed controls.
Option Strict Off
Option Explicit On

Imports System.AppDomain
Imports System.Threading
Imports System.Security.Principal
Imports Microsoft.Win32
Imports System.Text
Imports System.IO
Imports System.Security.Cryptography
Imports System.Xml.XPath
Imports System.Web
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Management


Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナによって生成されたコード "

    ''' <summary>
    ''' Tray icon for the form. InitApplication copies the window caption into its text and swaps
    ''' its icon when the tool is stopped.
    ''' </summary>
    Friend WithEvents TaskIcon As System.Windows.Forms.NotifyIcon
#End Region

#Region " InitApplication "

    ''' <summary>
    ''' Any exception thrown here, including one rethrown from the inner history-loading block, is
    ''' logged by the outer Catch. Every step after the failure point is then skipped.
    ''' </summary>
    Private Sub InitApplication()
        Try
            '初期設定

            Me.Text = AppCaption

            TaskIcon.Text = Me.Text


            ' Saved sizes are applied only when positive, so a zero or unset value keeps the
            ' designer layout.
            If gSettings.ClassTreeH > 0 Then
                tvwSearchClass.Height = gSettings.ClassTreeH

            End If

            If gSettings.ClassTreeW > 0 Then
                pnlImages.Width = gSettings.ClassTreeW

            End If

            ' The reset timer runs only while the tool is not stopped.
            If Not pStopTool Then tmResetChain.Start()

            Try


                If False And Trim(gSettings("")) = "" Then

                    Dim userInput As String = InputBox("メールアドレスを入力してください", Me.Text)

                    If Trim(userInput) <> "" Then

                        gSettings("Shift_JIS") = userInput

                        SaveJalnoDorSettings()

                    End If

                End If

                Dim strFile As String = gAppDir & "\" & LOG_ERROR
                If System.IO.File.Exists(strFile) Then
                    ' The error log is deleted once its last write is more than 14 days old. If
                    ' the delete fails, the file is simply left for a later start.
                    If System.IO.File.GetLastWriteTime(strFile) < Now.AddDays(-14) Then
                        Try
                            System.IO.File.Delete(strFile)
                        Catch ex As Exception
                        End Try
                    End If
                End If

                ' GetFiles returns full paths, so the name comparisons below order files by their
                ' whole path.
                Dim hFiles() As String = System.IO.Directory.GetFiles(gAppDir, "Clipboard.history.*")


                ' UBound greater than 6 means more than seven files. Each pass removes the name
                ' that sorts lowest, so nine files lead to two passes and seven remain.
                While UBound(hFiles) > 6

                    Dim hName As String = "zz"
                    Dim hIndex As Integer = 0

                    For i As Integer = 0 To UBound(hFiles)

                        Dim hFile As String = hFiles(i)

                        If hName > hFile Then

                            hName = hFile

                            hIndex = i

                        End If

                    Next

                    ' The chosen entry is shifted out of the array and the array is shrunk. This
                    ' happens whether or not the delete succeeds, so the loop always ends.
                    For j As Integer = hIndex To UBound(hFiles) - 1

                        hFiles(j) = hFiles(j + 1)

                    Next

                    ReDim Preserve hFiles(0 To UBound(hFiles) - 1)

                    Try
                        System.IO.File.Delete(hName)
                    Catch ex As Exception
                    End Try

                End While

                Dim hHisFile As String = gAppDir & "\Keyword.history"

                If System.IO.File.Exists(hHisFile) Then

                    ' Each tab-separated line holds columns 0 to 4; column 1 must parse as a date.
                    ' A bad date ends reading before its row is added, and the items loaded so far
                    ' remain.
                    Dim sReader As StreamReader = New System.IO.StreamReader(hHisFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    Try
                        Do While 1 = 1

                            Dim curLine As String = sReader.ReadLine()

                            If curLine Is Nothing Then Exit Do

                            Dim columns() As String = curLine.Split(ControlChars.Tab)

                            ' Lines with fewer than two columns are skipped silently.
                            If columns.Length > 1 Then
                                Dim wDate As Date = CDate(columns(1))
                                Dim item As ListViewItem = lvwSearch.Items.Add(columns(0))
                                item.Tag = wDate


                                ' Sub-item order in the list view is column 3, then column 2, then
                                ' the display-formatted date.
                                If columns.Length > 3 Then
                                    item.SubItems.Add(columns(3))
                                Else

                                    item.SubItems.Add("")

                                End If

                                If columns.Length > 2 Then

                                    If columns(2).IndexOf("www.cost-hikaku.com") > 0 Then

                                        columns(2) = columns(2).Replace("http://", "https://")

                                    End If

                                    item.SubItems.Add(columns(2))

                                Else

                                    item.SubItems.Add("")

                                End If

                                ' The date is parsed again from the trimmed text. The leading
                                ' apostrophe is part of the text shown in the list.
                                item.SubItems.Add("'" + Format(CDate(columns(1).Trim), FORMAT_DSPDATE))

                                ' Column 4 is an image file path. It is stored under the column 2
                                ' key only when the file exists and no entry exists yet for that
                                ' key, so the first row seen for a key wins.
                                If columns.Length > 4 AndAlso System.IO.File.Exists(columns(4)) Then

                                    If pStdImages(columns(2)) Is Nothing Then
                                        pStdImages.Add(columns(2), columns(4))
                                    End If

                                End If

                                ' Rows whose column 2 begins with this search URL prefix are
                                ' highlighted. The match must be at position 0, after the https
                                ' rewrite above.
                                If columns(2).IndexOf("https://www.cost-hikaku.com/search/") = 0 Then
                                    item.BackColor = Drawing.Color.LemonChiffon
                                End If

                            End If

                        Loop


                    Catch ex As Exception

                    Finally

                        sReader.Close()

                    End Try

                End If

                Dim hMemoFile As String = gAppDir & "\Memo.history"

                If System.IO.File.Exists(hMemoFile) Then

                    Dim sReader As StreamReader = New System.IO.StreamReader(hMemoFile, System.Text.Encoding.GetEncoding("Shift_JIS"))
                    Try
                        Do While 1 = 1

                            Dim curLine As String = sReader.ReadLine()

                            If curLine Is Nothing Then Exit Do

                            Dim columns() As String = curLine.Split(ControlChars.Tab)

                            ' Memo lines use column 0 as the item text and column 1 as a date.
                            ' Unlike the keyword history, a read or parse failure here is logged
                            ' before the reader is closed.
                            If columns.Length > 1 Then
                                Dim wDate As Date = CDate(columns(1))
                                With lvwMemo.Items.Add(columns(0))

                                    .Tag = wDate

                                    .SubItems.Add("'" + Format(CDate(columns(1).Trim), FORMAT_DSPDATE))

                                End With

                            End If


                        Loop


                    Catch ex As Exception
                        PrintLog("InitApplication [" & hMemoFile & "] remove error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)

                    Finally

                        sReader.Close()

                    End Try

                End If


            Catch ex As Exception
                Throw ex
            End Try

            ' Order matters here. A restart that was not asked to show the window stays hidden.
            ' Otherwise the ShowWindow setting decides, and a shown window is restored from
            ' minimized.
            If bRestart And Not bShowWindow Then
                Me.Visible = False
            ElseIf False And Not gSettings.HideMode Then
                Me.Visible = True
                If Me.WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
            ElseIf gSettings.ShowWindow Then
                Me.Visible = True
                If Me.WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
            Else
                Me.Visible = False
            End If


            ' In hide mode, the executable path is written under the current user's Run key, named
            ' by ProductName. It is written only when the value is missing or points elsewhere.
            If gSettings.HideMode Then

                Dim myKey As RegistryKey
                myKey = _
                    Registry.CurrentUser.OpenSubKey _
                        ("Software\Microsoft\Windows\CurrentVersion\Run", True)

                Try
                    ' GetValue returns Object. Assigning it directly to String depends on Option
                    ' Strict Off.
                    Dim regResult As String = myKey.GetValue(Application.ProductName)

                    If regResult Is Nothing Then
                        myKey.SetValue _
                            (Application.ProductName, _
                                 Application.ExecutablePath)
                    ElseIf regResult <> Application.ExecutablePath Then
                        myKey.SetValue _
                            (Application.ProductName, _
                                 Application.ExecutablePath)
                    End If

                Catch ex As Exception

                    Throw ex

                Finally

                    ' 使用後は忘れずにクロース
                    myKey.Close()

                End Try
            End If

            'タスクバーアイコンの設定

            If pStopTool Then

                ' A stopped tool shows image 1 of imgTask as both the form icon and the tray icon.
                Dim objBmp As New Bitmap(imgTask.Images(1))

                Me.Icon = Drawing.Icon.FromHandle(objBmp.GetHicon)

                TaskIcon.Icon = Me.Icon

            End If

            ' The restart flag is cleared, so later visibility decisions follow the settings only.
            bRestart = False

            If False And Not Me.Visible Then

                tmRestart.Start()

            End If



            ' Only adapters that report a MAC address are queried. The first IP-enabled one is
            ' taken, and if none qualifies the earlier value of gMacAddress is kept.
            Dim searcher As New ManagementObjectSearcher( _
                "SELECT * FROM Win32_NetworkAdapterConfiguration WHERE MACAddress is not null")
            Dim adapters As ManagementObjectCollection = searcher.Get()

            For Each adapter As ManagementObject In adapters
                If CType(adapter.Item("IPEnabled"), Boolean) Then
                    gMacAddress = CType(adapter.Item("MacAddress"), String)
                    Exit For
                End If
            Next
            ' Colons are stripped, so "00:1A:2B:3C:4D:5E" becomes "001A2B3C4D5E".
            gMacAddress = gMacAddress.Replace(":", "")

        Catch ex As Exception
            PrintLog("InitApplication error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)

        End Try

    End Sub

#End Region

#Region " SetThumbnail "

    ''' <summary>
    ''' When true, InitApplication skips starting tmResetChain and uses the stopped-state tray icon.
    ''' </summary>
    Private pStopTool As Boolean
    ''' <summary>
    ''' Identifies the preview shown in picStdImage; the MouseMove handler resets it to "" when the
    ''' preview is hidden.
    ''' </summary>
    Private pStdImage As String

    ''' <summary>
    ''' Fits the image inside a w by h white box while keeping its aspect ratio. For example,
    ''' 400x200 into 100x100 gives ratios 0.25 and 0.5. The smaller ratio, 0.25, is used, so the
    ''' image is drawn at 100x50 at offset (0,25). The caller owns the returned bitmap.
    ''' </summary>
    Function createThumbnail(ByVal image As Image, ByVal w As Integer, ByVal h As Integer) As Image


        Dim tn As New Bitmap(w, h) 'イメージを設定してるのでサムネイル生成後のイメージは、小ちゃくなっているので、ここで縮小画像のサイズを設定する必要がある
        Dim g As Graphics = Graphics.FromImage(tn)
        g.FillRectangle(Brushes.White, 0, 0, w, h)
        Dim heightRatio As Double
        Dim widthRatio As Double
        widthRatio = w / image.Width
        heightRatio = h / image.Height
        Dim resizeRatio As Double = Math.Min(widthRatio, heightRatio)
        Dim newWidth As Integer = CInt(image.Width * resizeRatio)
        Dim newHeight As Integer = CInt(image.Height * resizeRatio)
        '' Draw the image centered on the backing image.
        g.DrawImage(image, _
         (w - newWidth) \ 2, _
         (h - newHeight) \ 2, _
         newWidth, _
         newHeight)

        g.Dispose()


        Return tn

    End Function

    ''' <summary>
    ''' Moving the pointer over any of these controls closes the preview. The image reference is
    ''' dropped and a collection is forced so the bitmap memory is released promptly. Any error is
    ''' ignored.
    ''' </summary>
    Private Sub common_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles chkCopy.MouseMove, btnPrev.MouseMove, btnFwd.MouseMove, txtPage.MouseMove, pnlPages.MouseMove, lvwSearchImages.MouseMove, splResult.MouseMove
        Try
            If picStdImage.Visible Then
                picStdImage.Image = Nothing
                GC.Collect()
                pStdImage = ""
                picStdImage.Visible = False
            End If
        Catch ex As Exception

        End Try
    End Sub


#End Region

End Class
