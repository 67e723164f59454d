' The tests share mdlMain's globals and one clipboard, so they run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts and ends frmMain as mdlMain.main does, in a data folder of the test's own under
''' XDG_DATA_HOME, and drives the message loop while a test waits.
''' </summary>
Module Helpers
    Private pCount As Integer

    ''' <summary>A new empty data folder as gAppDir, with no settings read yet.</summary>
    Function NewAppDir() As String
        pCount += 1
        gAppDir = Path.Combine(Environment.GetEnvironmentVariable("XDG_DATA_HOME"), "app" & pCount)
        If Directory.Exists(gAppDir) Then Directory.Delete(gAppDir, True)
        Directory.CreateDirectory(gAppDir)
        gSettings = Nothing
        NextHandle = IntPtr.Zero
        Return gAppDir
    End Function

    ''' <summary>Writes the settings file of the data folder.</summary>
    Sub WriteSettings(settings As clsSettings)
        gSettings = settings
        SaveJalnoDorSettings()
        gSettings = Nothing
    End Sub

    ''' <summary>Reads the settings and creates frmMain, as main does.</summary>
    Function StartMain() As frmMain
        gVersion = GetType(frmMain).Assembly.GetName().Version
        GetJalnoDorSettings()
        Dim frm As New frmMain
        Pump(300)
        Return frm
    End Function

    ''' <summary>Leaves the clipboard chain and disposes the form without the exit menu.</summary>
    Sub CloseMain(frm As frmMain)
        If frm.IsDisposed Then Return
        ChangeClipboardChain(frm.Handle, NextHandle)
        frm.TaskIcon.Visible = False
        frm.Dispose()
        Pump(100)
    End Sub

    ''' <summary>A file of the data folder, named as the program names it (folder & "\" & name).</summary>
    Function AppFile(name As String) As String
        Return gAppDir & "\" & name
    End Function

    Sub WriteShiftJis(name As String, ParamArray lines() As String)
        File.WriteAllText(AppFile(name), String.Join(vbCrLf, lines) & vbCrLf, Text.Encoding.GetEncoding("Shift_JIS"))
    End Sub

    Function ReadShiftJis(name As String) As String()
        Return File.ReadAllLines(AppFile(name), Text.Encoding.GetEncoding("Shift_JIS"))
    End Function

    Sub Pump(ms As Integer)
        WaitFor(Function() False, ms)
    End Sub

    Function WaitFor(cond As Func(Of Boolean), Optional ms As Integer = 10000) As Boolean
        Dim limit As DateTime = DateTime.Now.AddMilliseconds(ms)
        Do
            Application.DoEvents()
            If cond() Then Return True
            Threading.Thread.Sleep(20)
        Loop While DateTime.Now < limit
        Return False
    End Function

    ''' <summary>Runs act on the next shown form of exactly type T from a timer, for modal dialogs.</summary>
    Sub OnDialog(Of T As Form)(act As Action(Of T))
        Dim tm As New Timer With {.Interval = 200}
        AddHandler tm.Tick, Sub()
                                For Each frm As Form In Application.OpenForms
                                    If frm.GetType() Is GetType(T) AndAlso frm.Visible Then
                                        tm.Stop()
                                        act(DirectCast(frm, T))
                                        Exit For
                                    End If
                                Next
                            End Sub
        tm.Start()
    End Sub

    ''' <summary>The URLs that the stand-in browser was asked to open, oldest first.</summary>
    Function BrowserLog() As String()
        Dim log As String = Environment.GetEnvironmentVariable("JALNODOR_BROWSER_LOG")
        If Not File.Exists(log) Then Return New String() {}
        Return File.ReadAllLines(log)
    End Function

    Function Opened(url As String) As Boolean
        Return WaitFor(Function() BrowserLog().Contains(url), 5000)
    End Function

    Function EucJp(s As String) As String
        Return Web.HttpUtility.UrlEncode(Text.Encoding.GetEncoding("EUC-JP").GetBytes(s))
    End Function

    ''' <summary>Raises an event through its protected On... method, as the event's source does.</summary>
    Sub Raise(source As Object, method As String, e As EventArgs)
        source.GetType().GetMethod(method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(source, {e})
    End Sub

    ''' <summary>
    ''' Opens the history lists' context menu on lvw as a right click does: Mono's ContextMenu keeps
    ''' that control in src_control (Show itself runs a modal menu loop).
    ''' </summary>
    Sub MenuOn(frm As frmMain, lvw As ListView)
        GetType(ContextMenu).GetField("src_control", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(frm.mnuHistory, lvw)
    End Sub

    ''' <summary>A private field of frmMain.</summary>
    Function Field(frm As frmMain, name As String) As Object
        Return GetType(frmMain).GetField(name, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(frm)
    End Function
End Module
