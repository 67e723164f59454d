' Watches the Windows clipboard by joining the clipboard viewer chain, shows each new non-blank
' text in a label, and passes chain messages on to the next viewer. The constructor's order
' matters: LoadAppDataPath picks the data folder, GetJalnoDorSettings reads the XML settings from
' it, InitApplication ages out the error log and extra clipboard history files there, and only
' then is the window registered as a viewer. Load applies the saved size and topmost flag, and
' Closed leaves the chain. Errors are caught and appended by PrintLog to a log in the data folder.
Imports System.Xml.Serialization
Imports System.Web.HttpUtility

Public Class frmDebugMain

    Private Const WM_DRAWCLIPBOARD As Integer = &H308
    Private Const WM_CHANGECBCHAIN As Integer = &H30D
    Private Const WM_QUERYENDSESSION As Integer = &H11

    Private Const SETTING_JALNODOR As String = "JalnoDor.xml"               '設定ファイル名称
    Private Const FILE_KWDHISTORY As String = "Keyword.history"             'キーワード履歴名
    Private Const FILE_MEMOHISTORY As String = "Memo.history"               'メモ履歴名
    Private Const FILE_CLIPHISTORY As String = "Clipboard.history"          'クリップボード履歴名
    Private Const LOG_ERROR As String = "JalnoDor.error"                    'エラーログ名
    Private Const FORMAT_DSPDATE As String = "yyMMdd HHmm"                  '日時表示書式
    Private Const POPUP_DSPMSG_LEN As Integer = 40                          'ポップアップヘルプ時の表示Byte数

    ''' <summary>
    ''' Stays True until the first notice, which registration sends, so the clipboard content
    ''' present at registration is never shown.
    ''' </summary>
    Private pClipFirst As Boolean = True
    Private pKeyword_bef As String = ""                                     '直前のキーワード保持用
    Private ProcBrowser As Process                                          'ブラウザプロセス保持用
    ''' <summary>
    ''' Comes from SetClipboardViewer and is the next window in the chain; zero means this window is
    ''' last, and WndProc then forwards nothing.
    ''' </summary>
    Private NextHandle As IntPtr                                            '次のウィンドウプロセスIDポインタ
    ''' <summary>
    ''' If all four candidate folders fail, this keeps the last partial path tried.
    ''' </summary>
    Private pAppDir As String                                               '設定ファイルなどの置き場所
    Private pCloseMenu As Boolean = False                                   'ステータスメニュうをクリックしたかどうか
    Private pInitialize As Boolean = False                                  'インスタンスの初期化が完了しているかどうか
    Private pSettings As clsSettings                                        '設定情報

    Public Sub New()

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' InitializeComponent() 呼び出しの後で初期化を追加
        LoadAppDataPath()
        ' Must follow LoadAppDataPath, because the settings file is read from pAppDir.
        GetJalnoDorSettings()
        InitApplication()

        'クリップボード監視ウィンドウの登録
        NextHandle = SetClipboardViewer(Me.Handle)

        ' Set last, so it becomes True only after the folder, the settings, the start-up cleanup
        ' and the viewer registration have run.
        Me.pInitialize = True

    End Sub

    Private Sub frmDebugMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            '━━設定の復元

            If Me.pSettings IsNot Nothing Then
                ' If either stored dimension is zero or less, the designer size is kept.
                If Me.pSettings.Width > 0 And Me.pSettings.Height > 0 Then
                    Me.Size = New Size(Me.pSettings.Width, Me.pSettings.Height)                     '幅と高さ
                End If

                If Me.TopMost <> Me.pSettings.TopMost Then           '常に最前面に表示
                    Me.TopMost = Me.pSettings.TopMost
                End If

            End If

        Catch ex As Exception
            Me.PrintLog("frmMain_Load error. " & vbNewLine & ex.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Leaves the clipboard chain and gives NextHandle to the other viewers, so the chain stays
    ''' linked past this window once it is gone.
    ''' </summary>
    Private Sub frmDebugMain_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            '━━クリップボード連鎖から解放する
            ChangeClipboardChain(Me.Handle, NextHandle)

            '━━正常に起動した場合、すべてのプロセスを閉じる(終了時点で多重起動のけんはクリアになっているので)
            CloseShutdownApps()

        Catch ex As Exception
            Me.PrintLog("frmMain_Closed error. " & vbNewLine & ex.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Handles the two clipboard-chain messages and then always hands the message to the base form.
    ''' </summary>
    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Try
            Select Case m.Msg
                Case WM_DRAWCLIPBOARD
                    Dim strClip As String = GetClipboardText()

                    If strClip.Trim <> "" Then

                        If Me.pClipFirst = False Then
                            Me.lblClipBoard.Text = strClip
                        End If

                    End If

                    ' Cleared even when the text is blank, so only the notice sent at registration
                    ' is skipped.
                    Me.pClipFirst = False

                    ' Each viewer has to pass the notice on, or the viewers after it in the chain
                    ' stop getting clipboard updates.
                    If Me.NextHandle.ToInt64 <> 0 Then
                        'メッセージをClipboardチェイン内の次のウィンドウに送信
                        SendMessage(Me.NextHandle, m.Msg, m.WParam, m.LParam)
                    End If

                ' WParam is the window leaving the chain and LParam is the window after it; if the
                ' leaving window is our successor, we link to its successor and do not forward.
                Case WM_CHANGECBCHAIN
                    '連鎖から外れるウィンドウハンドルの場合
                    If Me.NextHandle.ToInt64 = m.WParam.ToInt64 Then
                        '連鎖から外れる
                        Me.NextHandle = m.LParam
                    Else
                        '連鎖から外れない場合は、メッセージを次のウィンドウに送信
                        If Me.NextHandle.ToInt64 <> 0 Then
                            SendMessage(Me.NextHandle, m.Msg, m.WParam, m.LParam)
                        End If
                    End If

            End Select

            MyBase.WndProc(m)
        Catch ex As Exception
            Me.PrintLog("WndProc [" & m.Msg & "] error. " & vbNewLine & ex.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Folders are tried in order: local AppData, roaming AppData, temp, then the exe folder. The
    ''' first one where the Galrolix\JalnoDor folders can be created or already exist wins. The result
    ''' has no trailing backslash, so callers add "\" themselves.
    ''' </summary>
    Private Sub LoadAppDataPath()
        Dim paths() As String
        Dim path As String

        Try
            '
            '以下の順序でパスの存在を確認し、書込み権限をチェックする
            '
            paths = New String() {System.Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData),
                                    System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData),
                                    IO.Path.GetTempPath,
                                    IO.Path.GetDirectoryName(Application.ExecutablePath)}

            ' Example: if a folder cannot be created under local AppData, the error is logged and
            ' roaming AppData is tried next.
            For Each path In paths

                Try

                    Me.pAppDir = path
                    ' The folder paths from GetFolderPath usually have no trailing backslash,
                    ' while GetTempPath ends with one, so the check covers both.
                    If Strings.Right(path, 1) <> "\" Then Me.pAppDir &= "\"
                    Me.pAppDir &= "Galrolix"
                    If Not IO.Directory.Exists(Me.pAppDir) Then IO.Directory.CreateDirectory(Me.pAppDir)

                    If Strings.Right(Me.pAppDir, 1) <> "\" Then Me.pAppDir &= "\"
                    Me.pAppDir &= "JalnoDor"
                    If Not IO.Directory.Exists(Me.pAppDir) Then
                        ' Example: "...\Galrolix\JalnoDor" becomes "...\Galrolix\GalrolixVavi"; if
                        ' that folder exists it is renamed in place, so its files are kept.
                        Dim oldDir As String = Me.pAppDir.Replace("JalnoDor", "GalrolixVavi")

                        If IO.Directory.Exists(oldDir) Then
                            IO.Directory.Move(oldDir, Me.pAppDir)
                        Else
                            IO.Directory.CreateDirectory(Me.pAppDir)
                        End If

                    End If

                    ' Reached only if nothing above threw; an exception goes to the Catch, and the
                    ' next base folder is tried with pAppDir rebuilt from its start.
                    Exit For

                Catch ex As Exception
                    Me.PrintLog("LoadAppDataPath error[" & path & "]. " & vbNewLine & ex.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
                End Try
            Next

        Catch ex As Exception
            Me.PrintLog("LoadAppDataPath error. " & vbNewLine & ex.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' アプリケーションとして必要な環境を整える(初回起動時など)
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitApplication()

        Try

            Try

                '-----リンクツールの制約でメールアドレスが必須なためアプリケーション起動時にメールアドレスの入力を求める
                'VERS:1.2.4627.30482    START
                If 0 And Me.pSettings("").Trim = "" Then
                    'VERS:1.2.4627.30482    END
                    Dim txt As String = InputBox("メールアドレスを入力してください", Me.Text)
                    If txt.Trim <> "" Then
                        Me.pSettings("Shift_JIS") = txt
                        SaveJalnoDorSettings()
                    End If
                End If

                '-----一定期間経過したエラーログを削除(必要以上にログが残らないように)
                Dim pathErrorLog As String = Me.pAppDir & "\" & LOG_ERROR

                If System.IO.File.Exists(pathErrorLog) Then
                    ' Example: a log last written 15 days ago is deleted at this start, while one
                    ' written yesterday keeps growing.
                    If System.IO.File.GetLastWriteTime(pathErrorLog) < Now.AddDays(-14) Then
                        Try
                            System.IO.File.Delete(pathErrorLog)
                        Catch ex As Exception
                        End Try
                    End If
                End If

                '-----クリップボード履歴を7世代を超えないように古いものを上書き
                Dim clipHistory() As String = IO.Directory.GetFiles(Me.pAppDir, FILE_CLIPHISTORY & ".*")

                ' Each pass deletes one file until seven remain; with nine files, two passes run.
                Do While clipHistory.Length > 7

                    ' A rooted path such as one starting "C:\" compares below "zz", so the first
                    ' entry always replaces this starting value.
                    Dim pathMinTime As String = "zz"
                    Dim idx As Integer = 0

                    For i As Integer = 0 To clipHistory.Length - 1
                        Dim pathClipboard As String = clipHistory(i)
                        ' The file to delete is the one whose full path is lowest as a string, not
                        ' the one with the oldest file time.
                        If (pathMinTime > pathClipboard) Then
                            pathMinTime = pathClipboard
                            idx = i
                        End If
                    Next

                    ' Moves the later entries down over the chosen one and shrinks the array by
                    ' one, so the count drops even when the delete fails and the loop still ends.
                    For i As Integer = idx To clipHistory.Length - 2
                        clipHistory(i) = clipHistory(i + 1)
                    Next
                    ReDim Preserve clipHistory(UBound(clipHistory) - 1)

                    Try
                        IO.File.Delete(pathMinTime)
                    Catch ex As Exception
                    End Try

                Loop

            Catch ex As Exception
                Throw ex
            End Try

        Catch ex As Exception
            Me.PrintLog("InitApplication error. " & vbNewLine & ex.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' 基本設定ファイルを取得
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub GetJalnoDorSettings()
        Try

            ' The new instance stays in use when the file is missing or cannot be parsed, so
            ' callers get default settings instead of Nothing.
            If Me.pSettings Is Nothing Then
                Me.pSettings = New clsSettings
            End If

            If System.IO.File.Exists(Me.pAppDir & "\" & SETTING_JALNODOR) Then
                Dim sr As System.IO.StreamReader
                Dim xs As New XmlSerializer(GetType(clsSettings))
                ' UTF-8 without a BOM, the same as the one SaveJalnoDorSettings writes.
                sr = New System.IO.StreamReader(Me.pAppDir & "\" & SETTING_JALNODOR, New System.Text.UTF8Encoding(False))
                Try
                    ' A parse failure is swallowed here and is not logged.
                    Me.pSettings = CType(xs.Deserialize(sr), clsSettings)
                Catch ex As Exception
                Finally
                    sr.Close()
                End Try
            End If
        Catch ex As Exception
            Me.PrintLog("GetJalnoDorSettings error. " & vbNewLine & ex.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' JalnoDorの設定ファイルを保存
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub SaveJalnoDorSettings()
        Try
            Dim sw As System.IO.StreamWriter
            Dim xs As New XmlSerializer(GetType(clsSettings))
            ' False replaces the whole file on every save; the encoding writes no BOM, the same as
            ' the reader in GetJalnoDorSettings expects.
            sw = New System.IO.StreamWriter(Me.pAppDir & "\" & SETTING_JALNODOR, False, New System.Text.UTF8Encoding(False))
            Try
                xs.Serialize(sw, Me.pSettings)
            Catch ex As Exception
            Finally
                sw.Close()
            End Try
        Catch ex As Exception
            Me.PrintLog("SaveJalnoDorSettings error. " & vbNewLine & ex.ToString & vbNewLine & ex.Message & vbNewLine & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' ログ出力
    ''' </summary>
    ''' <param name="Msg"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function PrintLog(ByVal Msg As String) As Boolean
        ' No path assigns the return value, so the result is always False.
        Try
            ' Nothing is logged until LoadAppDataPath has assigned the folder.
            If Me.pAppDir Is Nothing Then Exit Function

            Dim path As String = Me.pAppDir & "\" & LOG_ERROR

            ' The file is opened in append mode on each call and closed at once, so entries build
            ' up until InitApplication deletes the log once it is over 14 days old.
            Dim sw As New System.IO.StreamWriter(path, True, System.Text.Encoding.GetEncoding("Shift_JIS"))

            Try
                ' Each entry is a bracketed timestamp down to milliseconds and then the message;
                ' the extra vbNewLine leaves a blank line between entries.
                sw.WriteLine("[" & Format(Now, "yyyy/MM/dd HH:mm:ss.fff") & "]" & Msg & vbNewLine)
            Catch ex As Exception
            Finally
                sw.Close()
            End Try
        Catch ex As Exception

        End Try
    End Function

End Class
