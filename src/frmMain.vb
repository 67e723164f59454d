Option Strict Off
Option Explicit On

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナ生成コード "
    ''' <summary>
    ''' WithEvents lets handlers attach through Handles clauses, and assigning a new object to any
    ''' of these fields moves those handlers from the old instance to the new one.
    ''' </summary>
    Friend WithEvents mnuMain As System.Windows.Forms.MainMenu
    Friend WithEvents mniFile As System.Windows.Forms.MenuItem
    Friend WithEvents mniFile_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents mniSetting As System.Windows.Forms.MenuItem
    Friend WithEvents mniSetting_Mail As System.Windows.Forms.MenuItem
    Friend WithEvents mniSetting_ResultLines As System.Windows.Forms.MenuItem
    Friend WithEvents mniSetting_TopMost As System.Windows.Forms.MenuItem
    Friend WithEvents mniSetting_HideMode As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' A MenuItem can sit in only one menu, so the tray entries are separate instances from the
    ''' main-menu ones, and setting Checked on one does not change its counterpart.
    ''' </summary>
    Friend WithEvents mniTask_SettingShowWindow As System.Windows.Forms.MenuItem
    Friend WithEvents mniSetting_Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniSetting_ShowWindow As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_SettingSep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_Sep3 As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_Memo As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Forms timers raise Tick on the UI thread, so their handlers can touch controls directly but
    ''' stall the window while they run.
    ''' </summary>
    Friend WithEvents tmResetChain As System.Windows.Forms.Timer
    Friend WithEvents tmRestart As System.Windows.Forms.Timer
    Friend WithEvents mniFile_Sep1 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' This item and mniTask_StopTool share one Click handler and one Popup refresh, so both always
    ''' show the same stopped state.
    ''' </summary>
    Friend WithEvents mniFile_Stop As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_Sep4 As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_StopTool As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_SettingSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_SettingAutoStart As System.Windows.Forms.MenuItem
    Friend WithEvents mniSetting_Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mniSetting_AutoStart As System.Windows.Forms.MenuItem
#End Region
    Friend WithEvents imgTask As System.Windows.Forms.ImageList
    Friend WithEvents chkCopy As System.Windows.Forms.CheckBox 'Ｃ（検索対象：コピー有り）
    Friend WithEvents tipMain As System.Windows.Forms.ToolTip
    Friend WithEvents imgStdList As System.Windows.Forms.ImageList
    Friend WithEvents pnlImages As System.Windows.Forms.Panel
    Friend WithEvents btnPrev As System.Windows.Forms.Button
    Friend WithEvents btnFwd As System.Windows.Forms.Button
    Friend WithEvents txtPage As System.Windows.Forms.TextBox
    Friend WithEvents pnlPages As System.Windows.Forms.Panel
    Friend WithEvents picStdImage As System.Windows.Forms.PictureBox
    Friend WithEvents mniHistory_Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniHistory_Memo As System.Windows.Forms.MenuItem
    Friend WithEvents imgStamp As System.Windows.Forms.ImageList
    Friend WithEvents mniHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_Sep5 As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_Help As System.Windows.Forms.MenuItem
    Friend WithEvents lvwSearchImages As System.Windows.Forms.ListView
    ''' <summary>
    ''' A Splitter resizes the control docked just before it in the parent's z-order, so reordering
    ''' controls changes which pane it moves.
    ''' </summary>
    Friend WithEvents splSearchImages As System.Windows.Forms.Splitter
    Friend WithEvents tvwSearchClass As System.Windows.Forms.TreeView
    Friend WithEvents imgClassTree As System.Windows.Forms.ImageList
    Friend WithEvents splResult As System.Windows.Forms.Splitter
    Friend WithEvents mniHistory_SpecComp As System.Windows.Forms.MenuItem
    Friend WithEvents mniHistory_Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents pnlAction As System.Windows.Forms.Panel
    Friend WithEvents lvwSearch As System.Windows.Forms.ListView
    Friend WithEvents lvhSearchResult As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvhStdName As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvhStdNameList As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvhSearchDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents btnSpecComp As System.Windows.Forms.Button
    Friend WithEvents btnCostHikaku As System.Windows.Forms.Button
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents btnMemo As System.Windows.Forms.Button
    Friend WithEvents mnuTaskIcon As System.Windows.Forms.ContextMenu
    Friend WithEvents mniTask_Search As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_Sep1 As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_ChangeWindowState As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_Sep2 As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_Setting As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_SettingMail As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_SettingResultLines As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_SettingTopMost As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_SettingHideMode As System.Windows.Forms.MenuItem
    Friend WithEvents mniTask_Exit As System.Windows.Forms.MenuItem
    Friend WithEvents tbpSearch As System.Windows.Forms.TabPage
    Friend WithEvents tbpMemo As System.Windows.Forms.TabPage
    Friend WithEvents lvhMemo As System.Windows.Forms.ColumnHeader
    Friend WithEvents lvhRegDate As System.Windows.Forms.ColumnHeader
    Friend WithEvents mnuHistory As System.Windows.Forms.ContextMenu
    Friend WithEvents mniHistory_Delete As System.Windows.Forms.MenuItem

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' This is set by JoinClipboardChain and cleared by the first WM_DRAWCLIPBOARD after each join,
    ''' including each rejoin made by tmResetChain.
    ''' </summary>
    Private pClipFirst As Boolean                               '参加直後の通知を読み飛ばす
    ''' <summary>
    ''' The Closing handler cancels the close while this is False; ExitApplication sets it to True
    ''' just before Application.Exit, so only that path really closes the form.
    ''' </summary>
    Private pCloseMenu As Boolean                               '終了メニューをクリックしたかどうか
    ''' <summary>
    ''' This holds the normal icon, taken once in the constructor, so it can be put back when
    ''' auto-copy resumes after the stopped icon was shown.
    ''' </summary>
    Private pIcon As Icon                                       '自動コピー中のアイコン

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。
        pStdImages = New SortedList
        ' This is captured before any icon swap, so it is the icon the form got from
        ' InitializeComponent.
        pIcon = Me.Icon

        ' Thumbnails are disposed once added, so the image list must copy them at once: its
        ' handle is made here, as the list view makes it when shown on Windows.
        Dim hImgStd As IntPtr = imgStdList.Handle

        '起動時に自動コピーを開始しない場合は停止状態で起動する
        pStopTool = Not gSettings.AutoStart

        'クリップボード監視ウィンドウの登録
        If Not pStopTool Then JoinClipboardChain()

        ' This runs after pStopTool is set and, when auto-start is on, after the window has joined
        ' the clipboard chain.
        InitApplication()

        ' This is set last, only after every setup step above has finished.
        pInitialize = True

    End Sub

    'Form は Dispose をオーバーライドしてコンポーネントリストをクリーンアップします。
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Joins the clipboard viewer chain at its head. The notice that joining brings is skipped.
    ''' </summary>
    Private Sub JoinClipboardChain()
        ' This flag must be set before SetClipboardViewer, because joining sends WM_DRAWCLIPBOARD
        ' to the new viewer during that call; without it, whatever is already on the clipboard
        ' would land in the keyword box and might be searched.
        pClipFirst = True
        ' SetClipboardViewer returns the window that was head of the chain before us, which
        ' becomes the window we forward to; it is zero when we are the only viewer, and WndProc
        ' checks for zero before forwarding.
        NextHandle = SetClipboardViewer(Me.Handle)
    End Sub

#Region "クリップボード監視"
    ''' <summary>
    ''' These are the standard Win32 clipboard-viewer messages. WM_DRAWCLIPBOARD is sent when the
    ''' clipboard content changes; for WM_CHANGECBCHAIN, wParam is the window that leaves and lParam
    ''' is the window that followed it.
    ''' </summary>
    Private Const WM_DRAWCLIPBOARD As Integer = &H308
    Private Const WM_CHANGECBCHAIN As Integer = &H30D

    ''' <summary>
    ''' While auto-copy runs, copied text goes into the keyword box, and with chkCopy checked it
    ''' is searched at once. Every notice is passed on to the next window of the chain.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            Select Case m.Msg
                Case WM_DRAWCLIPBOARD
                    ' The clipboard is read on every notice, even the one that is skipped right
                    ' after joining.
                    Dim strClip As String = GetClipboardText()

                    If pClipFirst Then
                        pClipFirst = False
                    ElseIf Not pStopTool And strClip.Trim <> "" Then
                        txtKeyword.Text = strClip
                        ' This calls the button's handler directly, so an automatic search behaves
                        ' exactly like a click on 検索.
                        If chkCopy.Checked Then btnSearch_Click(Me, EventArgs.Empty)
                    End If

                    'メッセージをClipboardチェイン内の次のウィンドウに送信
                    If NextHandle.ToInt64 <> 0 Then
                        SendMessage(NextHandle, m.Msg, m.WParam, m.LParam)
                    End If

                Case WM_CHANGECBCHAIN
                    '連鎖から外れるウィンドウハンドルの場合
                    If NextHandle.ToInt64 = m.WParam.ToInt64 Then
                        NextHandle = m.LParam
                    ElseIf NextHandle.ToInt64 <> 0 Then
                        SendMessage(NextHandle, m.Msg, m.WParam, m.LParam)
                    End If

            End Select

            ' Default processing runs for every message, including the two handled above. Because
            ' the call sits inside the Try, an exception in the clipboard handling skips it for
            ' that message, and the error is only logged.
            MyBase.WndProc(m)
        Catch ex As Exception
            PrintLog("WndProc [" & m.Msg & "] error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' 自動コピーの停止/再開
    ''' </summary>
    Private Sub mniFile_Stop_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniFile_Stop.Click, mniTask_StopTool.Click
        Try
            pStopTool = Not pStopTool
            If pStopTool Then
                '━━クリップボード連鎖から解放する
                ChangeClipboardChain(Me.Handle, NextHandle)
                ' The timer must stop; otherwise its next tick would rejoin the chain while the
                ' tool is stopped.
                tmResetChain.Stop()
                ' The stopped icon is made from the second image of imgTask by drawing it to a
                ' bitmap and taking an icon handle from it.
                Me.Icon = Drawing.Icon.FromHandle(New Bitmap(imgTask.Images(1)).GetHicon)
            Else
                ' Rejoining sets pClipFirst again, so the clipboard content at the moment of
                ' resuming is not pasted.
                JoinClipboardChain()
                tmResetChain.Start()
                Me.Icon = pIcon
            End If
            ' The tray icon mirrors the window icon, so the tray also shows whether auto-copy is
            ' running.
            TaskIcon.Icon = Me.Icon
            ' This refreshes both check marks right away, without waiting for the next menu popup.
            mniFile_Popup(sender, e)
        Catch ex As Exception
            PrintLog("mniFile_Stop_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' This runs when either menu opens and after each toggle. Both items are set because they are
    ''' separate MenuItem instances.
    ''' </summary>
    Private Sub mniFile_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniFile.Popup, mnuTaskIcon.Popup
        mniFile_Stop.Checked = pStopTool
        mniTask_StopTool.Checked = pStopTool
    End Sub

    ''' <summary>
    ''' Leaves and rejoins the clipboard viewer chain, so a chain that another program broke is
    ''' mended.
    ''' </summary>
    Private Sub tmResetChain_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmResetChain.Tick
        Try
            ' The order matters: leaving first keeps the window from being in the chain twice. The
            ' rejoin then resets pClipFirst, so each tick does not re-paste the current clipboard
            ' text.
            ChangeClipboardChain(Me.Handle, NextHandle)
            JoinClipboardChain()
        Catch ex As Exception
            PrintLog("tmResetChain_Tick error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "ウィンドウ"
    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            '━━設定の復元
            If gSettings.WindowX <> -1 And gSettings.WindowY <> -1 Then
                Me.Location = New Point(gSettings.WindowX, gSettings.WindowY)
            End If
            ' A zero or negative saved size, or a column width below, means nothing usable was
            ' saved, so the value from InitializeComponent is kept.
            If gSettings.Width > 0 And gSettings.Height > 0 Then
                Me.Size = New Size(gSettings.Width, gSettings.Height)
            End If
            ' TopMost is assigned only when it differs, so the window is not restacked needlessly.
            If Me.TopMost <> gSettings.TopMost Then
                Me.TopMost = gSettings.TopMost
            End If

            If gSettings.SrchCol1Width > 0 Then lvhSearchResult.Width = gSettings.SrchCol1Width
            If gSettings.SrchCol2Width > 0 Then lvhStdName.Width = gSettings.SrchCol2Width
            If gSettings.SrchCol3Width > 0 Then lvhStdNameList.Width = gSettings.SrchCol3Width
            If gSettings.SrchCol4Width > 0 Then lvhSearchDate.Width = gSettings.SrchCol4Width
            If gSettings.MemoCol1Width > 0 Then lvhMemo.Width = gSettings.MemoCol1Width
            If gSettings.MemoCol2Width > 0 Then lvhRegDate.Width = gSettings.MemoCol2Width
        Catch ex As Exception
            PrintLog("frmMain_Load error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The close box hides the window to the tray; only 終了 ends the program.
    ''' </summary>
    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' When the user closes the window, it is only hidden while the tray icon and clipboard
        ' watching stay alive.
        If Not pCloseMenu Then
            e.Cancel = True
            Me.Visible = False
        End If
    End Sub

    Private Sub mniTask_ChangeWindowState_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniTask_ChangeWindowState.Click
        If Me.Visible Then
            Me.Visible = False
        Else
            Me.Visible = True
            ' A window hidden while minimized would come back still minimized, so it is restored
            ' to normal before Activate brings it to the front.
            If Me.WindowState = FormWindowState.Minimized Then WindowState = FormWindowState.Normal
            Me.Activate()
        End If
    End Sub

    Private Sub mniFile_Exit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniFile_Exit.Click, mniTask_Exit.Click
        ExitApplication()
    End Sub

    ''' <summary>
    ''' Ends this copy so that main starts a new one, shown or hidden as this one is now.
    ''' </summary>
    Private Sub tmRestart_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles tmRestart.Tick
        ' These flags are set before ExitApplication, because it ends Application.Run and the code
        ' after that reads them to decide on a restart and whether to show the window.
        bRestart = True
        bShowWindow = Me.Visible
        ExitApplication()
    End Sub

    ''' <summary>
    ''' Saves the window's place, size and column widths, leaves the clipboard chain and ends
    ''' Application.Run.
    ''' </summary>
    Private Sub ExitApplication()
        Try
            ' Settings are saved first, so the window and column layout survive even when a later
            ' step throws.
            gSettings.WindowX = Me.Left
            gSettings.WindowY = Me.Top
            gSettings.Width = Me.Width
            gSettings.Height = Me.Height
            gSettings.SrchCol1Width = lvhSearchResult.Width
            gSettings.SrchCol2Width = lvhStdName.Width
            gSettings.SrchCol3Width = lvhStdNameList.Width
            gSettings.SrchCol4Width = lvhSearchDate.Width
            gSettings.MemoCol1Width = lvhMemo.Width
            gSettings.MemoCol2Width = lvhRegDate.Width
            SaveJalnoDorSettings()

            '━━クリップボード連鎖から解放する
            If Not pStopTool Then ChangeClipboardChain(Me.Handle, NextHandle)
            tmResetChain.Stop()

            CloseShutdownApps()

            ' Hiding the tray icon before exit keeps a dead icon from staying in the notification
            ' area after the process ends.
            TaskIcon.Visible = False
            ' This must come before Application.Exit, which raises the form's Closing event;
            ' without it, that close would be cancelled and the window only hidden.
            pCloseMenu = True
            Application.Exit()
        Catch ex As Exception
            PrintLog("ExitApplication error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub
#End Region

#Region "設定メニュー"
    Private Sub mniSetting_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniSetting.Popup, mniTask_Setting.Popup
        mniSetting_ShowWindow.Checked = gSettings.ShowWindow
        mniTask_SettingShowWindow.Checked = gSettings.ShowWindow
        mniSetting_TopMost.Checked = gSettings.TopMost
        mniTask_SettingTopMost.Checked = gSettings.TopMost
        mniSetting_HideMode.Checked = gSettings.HideMode
        mniTask_SettingHideMode.Checked = gSettings.HideMode
        mniSetting_AutoStart.Checked = gSettings.AutoStart
        mniTask_SettingAutoStart.Checked = gSettings.AutoStart
    End Sub

    Private Sub mniSetting_ShowWindow_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniSetting_ShowWindow.Click, mniTask_SettingShowWindow.Click
        ' Each toggle is saved immediately, and the popup handler is re-run so both menus' check
        ' marks match.
        gSettings.ShowWindow = Not gSettings.ShowWindow
        SaveJalnoDorSettings()
        mniSetting_Popup(sender, e)
    End Sub

    Private Sub mniSetting_TopMost_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniSetting_TopMost.Click, mniTask_SettingTopMost.Click
        gSettings.TopMost = Not gSettings.TopMost
        ' TopMost takes effect at once. AutoStart is only read in the constructor, so its change
        ' applies at the next start; ShowWindow and HideMode are only stored here.
        Me.TopMost = gSettings.TopMost
        SaveJalnoDorSettings()
        mniSetting_Popup(sender, e)
    End Sub

    Private Sub mniSetting_AutoStart_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniSetting_AutoStart.Click, mniTask_SettingAutoStart.Click
        gSettings.AutoStart = Not gSettings.AutoStart
        SaveJalnoDorSettings()
        mniSetting_Popup(sender, e)
    End Sub

    Private Sub mniSetting_HideMode_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniSetting_HideMode.Click, mniTask_SettingHideMode.Click
        gSettings.HideMode = Not gSettings.HideMode
        SaveJalnoDorSettings()
        mniSetting_Popup(sender, e)
    End Sub

    ''' <summary>
    ''' 履歴表示件数の変更：OK で件数を保存し、超えた履歴を削除する
    ''' </summary>
    Private Sub mniSetting_ResultLines_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniSetting_ResultLines.Click, mniTask_SettingResultLines.Click
        Try
            Dim frm As New frmInputNumeric
            frm.lblMsg.Text = "履歴の表示件数を入力してください。"
            ' The dialog starts with the current limit, and MaxResult is changed only when the
            ' user confirms with OK.
            frm.numResult.Value = gSettings.MaxResult
            If frm.ShowDialog(Me) = DialogResult.OK Then
                gSettings.MaxResult = frm.numResult.Value
                SaveJalnoDorSettings()
                ' Items are removed from the end of the list until the count fits. Example: with
                ' 50 entries and a new limit of 30, the last 20 are removed; a limit of 0 empties
                ' the list.
                While lvwSearch.Items.Count > gSettings.MaxResult
                    lvwSearch.Items.RemoveAt(lvwSearch.Items.Count - 1)
                End While
                ' The history is saved after trimming, so the stored history matches the shortened
                ' list.
                SaveKeywordHistory()
            End If
            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after its values are read.
            frm.Dispose()
        Catch ex As Exception
            PrintLog("mniSetting_ResultLines_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub mniSetting_Mail_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniSetting_Mail.Click, mniTask_SettingMail.Click
        Try
            ' The box starts with the stored value. InputBox returns an empty string on Cancel, so
            ' both Cancel and a blank entry keep the old setting.
            Dim userInput As String = InputBox("メールアドレスを入力してください", Me.Text, gSettings("Shift_JIS"))
            If Trim(userInput) <> "" Then
                gSettings("Shift_JIS") = userInput
                SaveJalnoDorSettings()
            End If
        Catch ex As Exception
            PrintLog("mniSetting_Mail_Click error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    Private Sub mniHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mniHelp.Click, mniTask_Help.Click
        ' The dialog is modal to this window and is disposed once it closes.
        Dim frm As New frmAbort
        frm.ShowDialog(Me)
        frm.Dispose()
    End Sub
#End Region
End Class
