Imports System.IO
Imports System.Text
Imports System.Xml
Imports System.Xml.Serialization
Imports System.Runtime.InteropServices
Imports Microsoft.Win32
Imports System.Net
Imports System.Management

Module mdlMain

    Public bRestart As Boolean
    Public bShowWindow As Boolean

    Public gAppDir As String
    Public gSettings As clsSettings

    Public NextHandle As IntPtr

    Public Declare Function SetClipboardViewer Lib "user32.dll" Alias _
    "SetClipboardViewer" (ByVal hWndNewViewer As IntPtr) As IntPtr

    Public Declare Function ChangeClipboardChain Lib "user32.dll" Alias _
    "ChangeClipboardChain" (ByVal hWndRemove As IntPtr, _
                     ByVal hWndNewNext As IntPtr) As Boolean

    Public Declare Function SendMessage Lib "user32.dll" Alias _
    "SendMessage" (ByVal hWnd As IntPtr, _
                   ByVal MSG As Integer, _
                   ByVal wParam As IntPtr, _
                   ByVal lParam As IntPtr) As Integer

    Public gMacAddress As String

    Public gVersion As Version

    Public Const SETTING_JALNODOR As String = "JalnoDor.xml"

    Public Const LOG_ERROR As String = "JalnoDor.error"

    Public Const COST_HIKAKU As String = "https://www.pricecheck.example"

    '終了すべきアプリ　トレンドマイクロに対応するため
    Public ShutdownApps() As String

    Public Const AppCaption As String = "ダハナビ最安値・比較ツール"

    Sub main()

        ' The mutex is named after the product, so every copy of the program shares it and only
        ' one copy runs per session.
        Dim AppMutex As New Threading.Mutex(False, Application.ProductName)

        ' A timeout of zero checks the mutex without waiting, and a second copy shows the notice
        ' and exits at once.
        If Not AppMutex.WaitOne(0, False) Then
            MsgBox("ダハナビ最安値・比較ツールは既に起動しています。", MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)
            Return
        End If

        ' アプリケーションデータフォルダを取得する
        ' 「C:\Documents and Settings\(ユーザ名)\Application Data」が取得できる
        LoadAppDataPath()

        Try

            Dim ass As System.Reflection.Assembly
            ass = System.Reflection.Assembly.GetExecutingAssembly()

            '自身のバージョン情報を取得する
            gVersion = ass.GetName().Version

            Try

                '最新バージョンを調べる
                Dim verUrl As String
                verUrl = COST_HIKAKU & "/software/jalnodor.ver"

                ' CWebClient オブジェクトを作成する
                Dim wc As New System.Net.WebClient()

                'Webページのソースを取得する
                Dim data As Byte() = wc.DownloadData(verUrl)
                ' The version file is decoded as EUC-JP and must parse as a Version; any parse or
                ' network failure is logged and the version check is skipped.
                Dim src As String = System.Text.Encoding.GetEncoding("EUC-JP").GetString(data)

                Dim vers As New Version(src)
                Dim cmp As Integer = vers.CompareTo(gVersion)

                ' The prompt appears only when the server's version is strictly newer; an equal or
                ' older version shows nothing.
                If (cmp > 0) Then
                    Dim msgText As String = "最新のバージョン「"

                    msgText = msgText & Trim(Str(vers.Major)) & "." & Trim(Str(vers.Minor))

                    msgText = msgText & "」が公開されています。"
                    msgText = msgText & ControlChars.NewLine
                    msgText = msgText & "ダウンロードページを表示しますか？"

                    ' DefaultButton2 makes "No" the default, so pressing Enter does not open the
                    ' browser.
                    If (MsgBox(msgText, MsgBoxStyle.Question + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes) Then
                        System.Diagnostics.Process.Start(COST_HIKAKU & "/software/download.html#vup")
                    End If

                End If

            Catch ex As Exception
                PrintLog("[MAIN] check software version" & vbCrLf & ex.ToString)
            End Try

        Catch ex As Exception

        End Try

        ' 設定ファイルを読み込む
        GetJalnoDorSettings()

        If gSettings.HideMode Then

            ' The flag is cleared and saved before the registry edit, so this block runs on one
            ' start only.
            gSettings.HideMode = False
            SaveJalnoDorSettings()

            Dim registryKey As RegistryKey
            registryKey = Registry.CurrentUser.OpenSubKey("Software\Microsoft\Windows\CurrentVersion\Run", True)
            Try
                Dim regResult As String
                regResult = DirectCast(registryKey.GetValue(Application.ProductName), String)
                If Not regResult Is Nothing Then
                    registryKey.DeleteValue(Application.ProductName)

                    ' When the Run entry existed, it is removed and this start ends without
                    ' showing any window. Finally still closes the key.
                    Return
                End If
            Catch ex As Exception
                PrintLog("mniTask_SettingHideMode_Click registry delete error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
            Finally
                registryKey.Close()
            End Try

        End If

        bRestart = False
        bShowWindow = False

        ' Element 0 is the executable path. Only the exact upper-case words SHOW, HIDE and DEBUG
        ' match, and SHOW wins over HIDE.
        Dim cmds As String() = System.Environment.GetCommandLineArgs()
        Dim bDebug As Boolean = False

        For Each CmdStr As String In cmds
            If CmdStr = "SHOW" Then '再起動モード
                bRestart = True
                bShowWindow = True
            ElseIf CmdStr = "HIDE" Then
                bRestart = True
            ElseIf CmdStr = "DEBUG" Then 'デバッグ用ウィンドウ
                bDebug = True
            End If
        Next CmdStr

        If bDebug Then
            ' The debug window takes the place of frmMain; closing it ends the program.
            Application.Run(New frmDebugMain)
        Else
            Dim MainFrm As New frmMain

            ' フォームの表示を開始する
            Application.Run()
        End If

        ' The mutex is released before the restart so the new process can take it.
        AppMutex.ReleaseMutex()

        If bRestart Then
            ' The new process gets the same SHOW or HIDE mode.
            System.Diagnostics.Process.Start(Application.ExecutablePath, IIf(bShowWindow, "SHOW", "HIDE"))
        End If

    End Sub

    ''' <summary>
    ''' アプリケーションデータパスを取得する
    ''' </summary>
    Private Sub LoadAppDataPath()
        Try
            ' The upper bound is 3, so the array holds four candidate base folders.
            Dim folders(3) As String
            folders(0) = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData)
            folders(1) = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments)
            folders(2) = System.IO.Path.GetTempPath
            folders(3) = System.IO.Path.GetDirectoryName(Application.ExecutablePath)

            ' フォルダが存在するかどうか調べる
            For Each f As String In folders
                Try
                    gAppDir = f
                    If (Right(f, 1) <> "\") Then gAppDir = gAppDir & "\"
                    gAppDir = gAppDir & "Galrolix"

                    If Not Directory.Exists(gAppDir) Then Directory.CreateDirectory(gAppDir)
                    If (Right(gAppDir, 1) <> "\") Then gAppDir = gAppDir & "\"
                    gAppDir = gAppDir & "JalnoDor"

                    If Not Directory.Exists(gAppDir) Then
                        Dim oldDir As String
                        oldDir = gAppDir.Replace("JalnoDor", "GalrolixVavi")

                        If (Directory.Exists(oldDir)) Then

                            System.IO.Directory.Move(oldDir, gAppDir)

                        Else

                            Directory.CreateDirectory(gAppDir)

                        End If

                    End If
                    Exit Sub
                Catch ex As Exception
                    PrintLog("LoadAppDataPath error[" & f & "]. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
                End Try
            Next
            Exit Sub

        Catch ex As Exception
            PrintLog("LoadAppDataPath error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' 設定ファイルを読み込む
    ''' </summary>
    Public Sub GetJalnoDorSettings()
        Try
            If gSettings Is Nothing Then gSettings = New clsSettings

            ' gAppDir has no trailing backslash. A missing file leaves the defaults, and an
            ' unreadable file leaves the defaults too.
            If File.Exists(gAppDir & "\" & SETTING_JALNODOR) Then
                Dim serializer As XmlSerializer = _
                    New XmlSerializer(GetType(clsSettings))
                ' ファイルを開く
                Dim sr As StreamReader = New System.IO.StreamReader(gAppDir & "\" & SETTING_JALNODOR, New System.Text.UTF8Encoding(False))

                Try
                    ' XMLファイルから読み込み、逆シリアル化する
                    gSettings = CType(serializer.Deserialize(sr), clsSettings)
                Catch ex As Exception
                Finally
                    ' ファイルを閉じる
                    sr.Close()
                End Try
            End If

        Catch ex As Exception
            PrintLog("GetJalnoDorSettings error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' 設定をファイルに書き込む
    ''' </summary>
    Public Sub SaveJalnoDorSettings()
        Try
            Dim serializer As XmlSerializer = _
                New XmlSerializer(GetType(clsSettings))
            ' 書き込むファイルを開く（UTF-8 BOM無し）
            Dim sw As StreamWriter = New StreamWriter(gAppDir & "\" & SETTING_JALNODOR, False, New System.Text.UTF8Encoding(False))

            Try
                ' シリアル化し、XMLファイルに保存する
                serializer.Serialize(sw, gSettings)
            Catch ex As Exception
            Finally
                ' ファイルを閉じる
                sw.Close()
            End Try

        Catch ex As Exception
            PrintLog("SaveJalnoDorSettings error. " & vbCrLf & ex.ToString & vbCrLf & ex.Message & vbCrLf & ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' クリップボードの文字列を取得する
    ''' </summary>
    Public Function GetClipboardText() As String
        ' Another program can hold the clipboard open. Reading is retried up to 10
        ' times, 100 ms apart, so it waits about 1 second at most.
        Dim loopCnt As Integer = 0
        Dim strClip As String = ""

        'クリップボードから内容を取得
        Do While loopCnt < 10
            Try
                Dim iData As System.Windows.Forms.IDataObject
                iData = System.Windows.Forms.Clipboard.GetDataObject()
                If iData.GetDataPresent(DataFormats.Text) Then
                    strClip = iData.GetData(DataFormats.Text)
                    ' This flattens the text to one line: CR is dropped, and LF and
                    ' tab become spaces. For example "a\r\nb\tc" becomes "a b c".
                    strClip = strClip.Replace(vbCr, "").Replace(vbLf, " ").Replace(vbTab, " ")
                End If
                Exit Do
            Catch ex As Exception
                loopCnt += 1
                Threading.Thread.Sleep(100)
            End Try
        Loop

        Return strClip
    End Function

    ''' <summary>
    ''' 終了すべきアプリ(ShutdownApps)のプロセスをすべて閉じる
    ''' </summary>
    Public Sub CloseShutdownApps()
        If mdlMain.ShutdownApps IsNot Nothing AndAlso mdlMain.ShutdownApps.Length > 0 Then
            Dim s As String
            Dim procName As String
            Dim proc As Diagnostics.Process

            For Each s In mdlMain.ShutdownApps

                ' GetProcessesByName takes a bare name, so "C:\x\foo.exe" becomes "foo". Every
                ' running process with that name is closed, not only the ones this program
                ' started.
                procName = System.IO.Path.GetFileNameWithoutExtension(s)

                Dim apps() As Diagnostics.Process = Diagnostics.Process.GetProcessesByName(procName)
                For Each proc In apps
                    '正常終了
                    Try
                        ' Asks politely first and allows each process up to 2 seconds to exit.
                        proc.CloseMainWindow()
                        proc.WaitForExit(2000)
                    Catch excp As Exception
                        PrintLog(proc.ProcessName & " の[CloseMainWindow]に失敗しました" & vbNewLine & excp.ToString)
                    End Try
                    '最後の手段として強制終了
                    If Not proc.HasExited Then
                        Try
                            proc.Kill()
                            proc.WaitForExit(2000)
                        Catch excp As Exception
                            PrintLog(proc.ProcessName & " の[Kill]に失敗しました" & vbNewLine & excp.ToString)
                        End Try
                    End If
                Next
            Next
        End If
    End Sub

    Public Function PrintLog(ByVal Msg As String) As Boolean
        Try

            Dim LogFile As String = gAppDir & "\" & LOG_ERROR

            Dim w As New StreamWriter(LogFile, True, System.Text.Encoding.GetEncoding("Shift_JIS"))

            Try
                ' WriteLine plus the extra CRLF leaves a blank line between entries.
                w.WriteLine("[" & Format(Now, "yyyy/MM/dd HH:mm:ss.fff") & "]" & Msg & vbCrLf)
            Catch ex As Exception
            Finally
                ' Close the stream.
                w.Close()
            End Try

        Catch ex As Exception

        End Try
    End Function

End Module
