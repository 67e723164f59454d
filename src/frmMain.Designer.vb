Partial Public Class frmMain
	Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナ で生成されたコード "

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.txtKeyword = New JalnoDor.clsExtTextBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.TaskIcon = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.mnuTaskIcon = New System.Windows.Forms.ContextMenu()
        Me.mniTask_Search = New System.Windows.Forms.MenuItem()
        Me.mniTask_Memo = New System.Windows.Forms.MenuItem()
        Me.mniTask_Sep1 = New System.Windows.Forms.MenuItem()
        Me.mniTask_ChangeWindowState = New System.Windows.Forms.MenuItem()
        Me.mniTask_Sep2 = New System.Windows.Forms.MenuItem()
        Me.mniTask_StopTool = New System.Windows.Forms.MenuItem()
        Me.mniTask_Sep3 = New System.Windows.Forms.MenuItem()
        Me.mniTask_Setting = New System.Windows.Forms.MenuItem()
        Me.mniTask_SettingMail = New System.Windows.Forms.MenuItem()
        Me.mniTask_SettingResultLines = New System.Windows.Forms.MenuItem()
        Me.mniTask_SettingSep1 = New System.Windows.Forms.MenuItem()
        Me.mniTask_SettingShowWindow = New System.Windows.Forms.MenuItem()
        Me.mniTask_SettingTopMost = New System.Windows.Forms.MenuItem()
        Me.mniTask_SettingHideMode = New System.Windows.Forms.MenuItem()
        Me.mniTask_SettingSep2 = New System.Windows.Forms.MenuItem()
        Me.mniTask_SettingAutoStart = New System.Windows.Forms.MenuItem()
        Me.mniTask_Sep4 = New System.Windows.Forms.MenuItem()
        Me.mniTask_Help = New System.Windows.Forms.MenuItem()
        Me.mniTask_Sep5 = New System.Windows.Forms.MenuItem()
        Me.mniTask_Exit = New System.Windows.Forms.MenuItem()
        Me.btnMemo = New System.Windows.Forms.Button()
        Me.tabHistory = New System.Windows.Forms.TabControl()
        Me.tbpSearch = New System.Windows.Forms.TabPage()
        Me.picStdImage = New System.Windows.Forms.PictureBox()
        Me.lvwSearch = New System.Windows.Forms.ListView()
        Me.lvhSearchResult = New System.Windows.Forms.ColumnHeader()
        Me.lvhStdName = New System.Windows.Forms.ColumnHeader()
        Me.lvhStdNameList = New System.Windows.Forms.ColumnHeader()
        Me.lvhSearchDate = New System.Windows.Forms.ColumnHeader()
        Me.mnuHistory = New System.Windows.Forms.ContextMenu()
        Me.mniHistory_Memo = New System.Windows.Forms.MenuItem()
        Me.mniHistory_Sep1 = New System.Windows.Forms.MenuItem()
        Me.mniHistory_SpecComp = New System.Windows.Forms.MenuItem()
        Me.mniHistory_Sep2 = New System.Windows.Forms.MenuItem()
        Me.mniHistory_Delete = New System.Windows.Forms.MenuItem()
        Me.pnlAction = New System.Windows.Forms.Panel()
        Me.btnCostHikaku = New System.Windows.Forms.Button()
        Me.btnSpecComp = New System.Windows.Forms.Button()
        Me.btnRanking = New System.Windows.Forms.Button()
        Me.splResult = New System.Windows.Forms.Splitter()
        Me.pnlImages = New System.Windows.Forms.Panel()
        Me.lvwSearchImages = New System.Windows.Forms.ListView()
        Me.imgStdList = New System.Windows.Forms.ImageList(Me.components)
        Me.splSearchImages = New System.Windows.Forms.Splitter()
        Me.tvwSearchClass = New System.Windows.Forms.TreeView()
        Me.imgClassTree = New System.Windows.Forms.ImageList(Me.components)
        Me.pnlPages = New System.Windows.Forms.Panel()
        Me.txtPage = New System.Windows.Forms.TextBox()
        Me.btnFwd = New System.Windows.Forms.Button()
        Me.btnPrev = New System.Windows.Forms.Button()
        Me.tbpMemo = New System.Windows.Forms.TabPage()
        Me.lvwMemo = New System.Windows.Forms.ListView()
        Me.lvhMemo = New System.Windows.Forms.ColumnHeader()
        Me.lvhRegDate = New System.Windows.Forms.ColumnHeader()
        Me.mnuMain = New System.Windows.Forms.MainMenu()
        Me.mniFile = New System.Windows.Forms.MenuItem()
        Me.mniFile_Stop = New System.Windows.Forms.MenuItem()
        Me.mniFile_Sep1 = New System.Windows.Forms.MenuItem()
        Me.mniFile_Exit = New System.Windows.Forms.MenuItem()
        Me.mniSetting = New System.Windows.Forms.MenuItem()
        Me.mniSetting_Mail = New System.Windows.Forms.MenuItem()
        Me.mniSetting_ResultLines = New System.Windows.Forms.MenuItem()
        Me.mniSetting_Sep1 = New System.Windows.Forms.MenuItem()
        Me.mniSetting_ShowWindow = New System.Windows.Forms.MenuItem()
        Me.mniSetting_TopMost = New System.Windows.Forms.MenuItem()
        Me.mniSetting_HideMode = New System.Windows.Forms.MenuItem()
        Me.mniSetting_Sep2 = New System.Windows.Forms.MenuItem()
        Me.mniSetting_AutoStart = New System.Windows.Forms.MenuItem()
        Me.mniHelp = New System.Windows.Forms.MenuItem()
        Me.tmResetChain = New System.Windows.Forms.Timer(Me.components)
        Me.tmRestart = New System.Windows.Forms.Timer(Me.components)
        Me.imgTask = New System.Windows.Forms.ImageList(Me.components)
        Me.chkCopy = New System.Windows.Forms.CheckBox()
        Me.tipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.imgStamp = New System.Windows.Forms.ImageList(Me.components)
        Me.tabHistory.SuspendLayout()
        Me.tbpSearch.SuspendLayout()
        Me.pnlAction.SuspendLayout()
        Me.pnlImages.SuspendLayout()
        Me.pnlPages.SuspendLayout()
        Me.tbpMemo.SuspendLayout()
        Me.SuspendLayout()
        '
        'txtKeyword
        '
        Me.txtKeyword.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtKeyword.Location = New System.Drawing.Point(32, 8)
        Me.txtKeyword.Name = "txtKeyword"
        Me.txtKeyword.Size = New System.Drawing.Size(232, 19)
        Me.txtKeyword.TabIndex = 1
        Me.txtKeyword.Text = ""
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Location = New System.Drawing.Point(272, 8)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(48, 23)
        Me.btnSearch.TabIndex = 2
        Me.btnSearch.Text = "検索"
        '
        'TaskIcon
        '
        Me.TaskIcon.ContextMenu = Me.mnuTaskIcon
        Me.TaskIcon.Icon = CType(resources.GetObject("TaskIcon.Icon"), System.Drawing.Icon)
        Me.TaskIcon.Text = "買い物便利ツール（３億商品価格比較）"
        Me.TaskIcon.Visible = True
        '
        'mnuTaskIcon
        '
        Me.mnuTaskIcon.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniTask_Search, Me.mniTask_Memo, Me.mniTask_Sep1, Me.mniTask_ChangeWindowState, Me.mniTask_Sep2, Me.mniTask_StopTool, Me.mniTask_Sep3, Me.mniTask_Setting, Me.mniTask_Sep4, Me.mniTask_Help, Me.mniTask_Sep5, Me.mniTask_Exit})
        '
        'mniTask_Search
        '
        Me.mniTask_Search.Index = 0
        Me.mniTask_Search.Text = "検索(&S)"
        '
        'mniTask_Memo
        '
        Me.mniTask_Memo.Index = 1
        Me.mniTask_Memo.Text = "メモ(&M)"
        '
        'mniTask_Sep1
        '
        Me.mniTask_Sep1.Index = 2
        Me.mniTask_Sep1.Text = "-"
        '
        'mniTask_ChangeWindowState
        '
        Me.mniTask_ChangeWindowState.Index = 3
        Me.mniTask_ChangeWindowState.Text = "ウィンドウの表示/非表示(&W)"
        '
        'mniTask_Sep2
        '
        Me.mniTask_Sep2.Index = 4
        Me.mniTask_Sep2.Text = "-"
        '
        'mniTask_StopTool
        '
        Me.mniTask_StopTool.Index = 5
        Me.mniTask_StopTool.Text = "自動コピーの停止/再開(&S)"
        '
        'mniTask_Sep3
        '
        Me.mniTask_Sep3.Index = 6
        Me.mniTask_Sep3.Text = "-"
        '
        'mniTask_Setting
        '
        Me.mniTask_Setting.Index = 7
        Me.mniTask_Setting.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniTask_SettingMail, Me.mniTask_SettingResultLines, Me.mniTask_SettingSep1, Me.mniTask_SettingShowWindow, Me.mniTask_SettingTopMost, Me.mniTask_SettingHideMode, Me.mniTask_SettingSep2, Me.mniTask_SettingAutoStart})
        Me.mniTask_Setting.Text = "設定(&C)"
        '
        'mniTask_SettingMail
        '
        Me.mniTask_SettingMail.Index = 0
        Me.mniTask_SettingMail.Text = "メールアドレスの変更(&M)"
        Me.mniTask_SettingMail.Visible = False
        '
        'mniTask_SettingResultLines
        '
        Me.mniTask_SettingResultLines.Index = 1
        Me.mniTask_SettingResultLines.Text = "履歴表示件数の変更(&L)"
        '
        'mniTask_SettingSep1
        '
        Me.mniTask_SettingSep1.Index = 2
        Me.mniTask_SettingSep1.Text = "-"
        '
        'mniTask_SettingShowWindow
        '
        Me.mniTask_SettingShowWindow.Index = 3
        Me.mniTask_SettingShowWindow.Text = "起動時にウィンドウを表示(&S)"
        '
        'mniTask_SettingTopMost
        '
        Me.mniTask_SettingTopMost.Index = 4
        Me.mniTask_SettingTopMost.Text = "ウィンドウを常に手前に表示(&T)"
        '
        'mniTask_SettingHideMode
        '
        Me.mniTask_SettingHideMode.Index = 5
        Me.mniTask_SettingHideMode.Text = "ツールの常駐(&R)"
        Me.mniTask_SettingHideMode.Visible = False
        '
        'mniTask_SettingSep2
        '
        Me.mniTask_SettingSep2.Index = 6
        Me.mniTask_SettingSep2.Text = "-"
        '
        'mniTask_SettingAutoStart
        '
        Me.mniTask_SettingAutoStart.Index = 7
        Me.mniTask_SettingAutoStart.Text = "起動時に自動コピーを開始(&A)"
        '
        'mniTask_Sep4
        '
        Me.mniTask_Sep4.Index = 8
        Me.mniTask_Sep4.Text = "-"
        '
        'mniTask_Help
        '
        Me.mniTask_Help.Index = 9
        Me.mniTask_Help.Text = "ヘルプ(&H)"
        '
        'mniTask_Sep5
        '
        Me.mniTask_Sep5.Index = 10
        Me.mniTask_Sep5.Text = "-"
        '
        'mniTask_Exit
        '
        Me.mniTask_Exit.Index = 11
        Me.mniTask_Exit.Text = "終了(&X)"
        '
        'btnMemo
        '
        Me.btnMemo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMemo.Location = New System.Drawing.Point(328, 8)
        Me.btnMemo.Name = "btnMemo"
        Me.btnMemo.Size = New System.Drawing.Size(48, 23)
        Me.btnMemo.TabIndex = 3
        Me.btnMemo.Text = "ﾒﾓ"
        '
        'tabHistory
        '
        Me.tabHistory.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabHistory.Controls.Add(Me.tbpSearch)
        Me.tabHistory.Controls.Add(Me.tbpMemo)
        Me.tabHistory.Location = New System.Drawing.Point(8, 32)
        Me.tabHistory.Name = "tabHistory"
        Me.tabHistory.SelectedIndex = 0
        Me.tabHistory.Size = New System.Drawing.Size(368, 288)
        Me.tabHistory.TabIndex = 4
        '
        'tbpSearch
        '
        Me.tbpSearch.Controls.Add(Me.picStdImage)
        Me.tbpSearch.Controls.Add(Me.lvwSearch)
        Me.tbpSearch.Controls.Add(Me.pnlAction)
        Me.tbpSearch.Controls.Add(Me.splResult)
        Me.tbpSearch.Controls.Add(Me.pnlImages)
        Me.tbpSearch.Location = New System.Drawing.Point(4, 21)
        Me.tbpSearch.Name = "tbpSearch"
        Me.tbpSearch.Size = New System.Drawing.Size(360, 263)
        Me.tbpSearch.TabIndex = 0
        Me.tbpSearch.Text = "検索用"
        '
        'picStdImage
        '
        Me.picStdImage.Location = New System.Drawing.Point(96, 56)
        Me.picStdImage.Name = "picStdImage"
        Me.picStdImage.Size = New System.Drawing.Size(50, 50)
        Me.picStdImage.TabIndex = 10
        Me.picStdImage.TabStop = False
        Me.picStdImage.Visible = False
        '
        'lvwSearch
        '
        Me.lvwSearch.CheckBoxes = True
        Me.lvwSearch.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvhSearchResult, Me.lvhStdName, Me.lvhStdNameList, Me.lvhSearchDate})
        Me.lvwSearch.ContextMenu = Me.mnuHistory
        Me.lvwSearch.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwSearch.FullRowSelect = True
        Me.lvwSearch.GridLines = True
        Me.lvwSearch.HideSelection = False
        Me.lvwSearch.Location = New System.Drawing.Point(123, 32)
        Me.lvwSearch.Name = "lvwSearch"
        Me.lvwSearch.Size = New System.Drawing.Size(237, 231)
        Me.lvwSearch.TabIndex = 14
        Me.lvwSearch.View = System.Windows.Forms.View.Details
        '
        'lvhSearchResult
        '
        Me.lvhSearchResult.Text = "ｷｰﾜｰﾄﾞ"
        Me.lvhSearchResult.Width = 150
        '
        'lvhStdName
        '
        Me.lvhStdName.Text = "名称"
        Me.lvhStdName.Width = 150
        '
        'lvhStdNameList
        '
        Me.lvhStdNameList.Text = "URL"
        Me.lvhStdNameList.Width = 300
        '
        'lvhSearchDate
        '
        Me.lvhSearchDate.Text = "検索日時"
        Me.lvhSearchDate.Width = 100
        '
        'mnuHistory
        '
        Me.mnuHistory.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniHistory_Memo, Me.mniHistory_Sep1, Me.mniHistory_SpecComp, Me.mniHistory_Sep2, Me.mniHistory_Delete})
        '
        'mniHistory_Memo
        '
        Me.mniHistory_Memo.Index = 0
        Me.mniHistory_Memo.Text = "メモ(&M)"
        '
        'mniHistory_Sep1
        '
        Me.mniHistory_Sep1.Index = 1
        Me.mniHistory_Sep1.Text = "-"
        '
        'mniHistory_SpecComp
        '
        Me.mniHistory_SpecComp.Index = 2
        Me.mniHistory_SpecComp.Text = "仕様の対比(&C)"
        '
        'mniHistory_Sep2
        '
        Me.mniHistory_Sep2.Index = 3
        Me.mniHistory_Sep2.Text = "-"
        '
        'mniHistory_Delete
        '
        Me.mniHistory_Delete.Index = 4
        Me.mniHistory_Delete.Text = "削除(&D)"
        '
        'pnlAction
        '
        Me.pnlAction.Controls.Add(Me.btnCostHikaku)
        Me.pnlAction.Controls.Add(Me.btnSpecComp)
        Me.pnlAction.Controls.Add(Me.btnRanking)
        Me.pnlAction.Dock = System.Windows.Forms.DockStyle.Top
        Me.pnlAction.Location = New System.Drawing.Point(123, 0)
        Me.pnlAction.Name = "pnlAction"
        Me.pnlAction.Size = New System.Drawing.Size(237, 32)
        Me.pnlAction.TabIndex = 13
        '
        'btnCostHikaku
        '
        Me.btnCostHikaku.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCostHikaku.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnCostHikaku.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnCostHikaku.ForeColor = System.Drawing.Color.Blue
        Me.btnCostHikaku.Location = New System.Drawing.Point(96, 6)
        Me.btnCostHikaku.Name = "btnCostHikaku"
        Me.btnCostHikaku.Size = New System.Drawing.Size(64, 23)
        Me.btnCostHikaku.TabIndex = 2
        Me.btnCostHikaku.Text = "ダハナビ"
        '
        'btnSpecComp
        '
        Me.btnSpecComp.Location = New System.Drawing.Point(8, 6)
        Me.btnSpecComp.Name = "btnSpecComp"
        Me.btnSpecComp.TabIndex = 0
        Me.btnSpecComp.Text = "仕様の対比"
        '
        'btnRanking
        '
        Me.btnRanking.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRanking.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnRanking.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnRanking.ForeColor = System.Drawing.Color.Blue
        Me.btnRanking.Location = New System.Drawing.Point(168, 6)
        Me.btnRanking.Name = "btnRanking"
        Me.btnRanking.Size = New System.Drawing.Size(64, 23)
        Me.btnRanking.TabIndex = 2
        Me.btnRanking.Text = "売れ筋"
        '
        'splResult
        '
        Me.splResult.Location = New System.Drawing.Point(120, 0)
        Me.splResult.Name = "splResult"
        Me.splResult.Size = New System.Drawing.Size(3, 263)
        Me.splResult.TabIndex = 11
        Me.splResult.TabStop = False
        '
        'pnlImages
        '
        Me.pnlImages.Controls.Add(Me.lvwSearchImages)
        Me.pnlImages.Controls.Add(Me.splSearchImages)
        Me.pnlImages.Controls.Add(Me.tvwSearchClass)
        Me.pnlImages.Controls.Add(Me.pnlPages)
        Me.pnlImages.Dock = System.Windows.Forms.DockStyle.Left
        Me.pnlImages.Location = New System.Drawing.Point(0, 0)
        Me.pnlImages.Name = "pnlImages"
        Me.pnlImages.Size = New System.Drawing.Size(120, 263)
        Me.pnlImages.TabIndex = 0
        '
        'lvwSearchImages
        '
        Me.lvwSearchImages.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwSearchImages.HideSelection = False
        Me.lvwSearchImages.LargeImageList = Me.imgStdList
        Me.lvwSearchImages.Location = New System.Drawing.Point(0, 75)
        Me.lvwSearchImages.MultiSelect = False
        Me.lvwSearchImages.Name = "lvwSearchImages"
        Me.lvwSearchImages.Size = New System.Drawing.Size(120, 164)
        Me.lvwSearchImages.TabIndex = 4
        '
        'imgStdList
        '
        Me.imgStdList.ImageSize = New System.Drawing.Size(50, 50)
        Me.imgStdList.TransparentColor = System.Drawing.Color.Transparent
        '
        'splSearchImages
        '
        Me.splSearchImages.Dock = System.Windows.Forms.DockStyle.Top
        Me.splSearchImages.Location = New System.Drawing.Point(0, 72)
        Me.splSearchImages.Name = "splSearchImages"
        Me.splSearchImages.Size = New System.Drawing.Size(120, 3)
        Me.splSearchImages.TabIndex = 1
        Me.splSearchImages.TabStop = False
        '
        'tvwSearchClass
        '
        Me.tvwSearchClass.Dock = System.Windows.Forms.DockStyle.Top
        Me.tvwSearchClass.HideSelection = False
        Me.tvwSearchClass.ImageList = Me.imgClassTree
        Me.tvwSearchClass.Location = New System.Drawing.Point(0, 0)
        Me.tvwSearchClass.Name = "tvwSearchClass"
        Me.tvwSearchClass.ShowRootLines = False
        Me.tvwSearchClass.Size = New System.Drawing.Size(120, 72)
        Me.tvwSearchClass.TabIndex = 0
        '
        'imgClassTree
        '
        Me.imgClassTree.ImageSize = New System.Drawing.Size(13, 13)
        Me.imgClassTree.ImageStream = CType(resources.GetObject("imgClassTree.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgClassTree.TransparentColor = System.Drawing.Color.Transparent
        '
        'pnlPages
        '
        Me.pnlPages.Controls.Add(Me.txtPage)
        Me.pnlPages.Controls.Add(Me.btnFwd)
        Me.pnlPages.Controls.Add(Me.btnPrev)
        Me.pnlPages.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.pnlPages.Enabled = False
        Me.pnlPages.Location = New System.Drawing.Point(0, 239)
        Me.pnlPages.Name = "pnlPages"
        Me.pnlPages.Size = New System.Drawing.Size(120, 24)
        Me.pnlPages.TabIndex = 3
        '
        'txtPage
        '
        Me.txtPage.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtPage.Location = New System.Drawing.Point(80, 0)
        Me.txtPage.Name = "txtPage"
        Me.txtPage.ReadOnly = True
        Me.txtPage.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtPage.Size = New System.Drawing.Size(24, 19)
        Me.txtPage.TabIndex = 1
        Me.txtPage.Text = ""
        '
        'btnFwd
        '
        Me.btnFwd.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnFwd.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFwd.Image = CType(resources.GetObject("btnFwd.Image"), System.Drawing.Image)
        Me.btnFwd.Location = New System.Drawing.Point(104, 0)
        Me.btnFwd.Name = "btnFwd"
        Me.btnFwd.Size = New System.Drawing.Size(16, 23)
        Me.btnFwd.TabIndex = 2
        '
        'btnPrev
        '
        Me.btnPrev.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnPrev.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnPrev.Image = CType(resources.GetObject("btnPrev.Image"), System.Drawing.Image)
        Me.btnPrev.Location = New System.Drawing.Point(64, 0)
        Me.btnPrev.Name = "btnPrev"
        Me.btnPrev.Size = New System.Drawing.Size(16, 23)
        Me.btnPrev.TabIndex = 0
        '
        'tbpMemo
        '
        Me.tbpMemo.Controls.Add(Me.lvwMemo)
        Me.tbpMemo.Location = New System.Drawing.Point(4, 21)
        Me.tbpMemo.Name = "tbpMemo"
        Me.tbpMemo.Size = New System.Drawing.Size(360, 263)
        Me.tbpMemo.TabIndex = 1
        Me.tbpMemo.Text = "ﾒﾓ用"
        '
        'lvwMemo
        '
        Me.lvwMemo.CheckBoxes = True
        Me.lvwMemo.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lvhMemo, Me.lvhRegDate})
        Me.lvwMemo.ContextMenu = Me.mnuHistory
        Me.lvwMemo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwMemo.FullRowSelect = True
        Me.lvwMemo.GridLines = True
        Me.lvwMemo.HideSelection = False
        Me.lvwMemo.Location = New System.Drawing.Point(0, 0)
        Me.lvwMemo.Name = "lvwMemo"
        Me.lvwMemo.Size = New System.Drawing.Size(360, 263)
        Me.lvwMemo.TabIndex = 0
        Me.lvwMemo.View = System.Windows.Forms.View.Details
        '
        'lvhMemo
        '
        Me.lvhMemo.Text = "ﾒﾓ"
        Me.lvhMemo.Width = 240
        '
        'lvhRegDate
        '
        Me.lvhRegDate.Text = "保存日時"
        Me.lvhRegDate.Width = 100
        '
        'mnuMain
        '
        Me.mnuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniFile, Me.mniSetting, Me.mniHelp})
        '
        'mniFile
        '
        Me.mniFile.Index = 0
        Me.mniFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniFile_Stop, Me.mniFile_Sep1, Me.mniFile_Exit})
        Me.mniFile.Text = "ﾌｧｲﾙ(&F)"
        '
        'mniFile_Stop
        '
        Me.mniFile_Stop.Index = 0
        Me.mniFile_Stop.Text = "自動コピーの停止/再開(&S)"
        '
        'mniFile_Sep1
        '
        Me.mniFile_Sep1.Index = 1
        Me.mniFile_Sep1.Text = "-"
        '
        'mniFile_Exit
        '
        Me.mniFile_Exit.Index = 2
        Me.mniFile_Exit.Text = "終了(&X)"
        '
        'mniSetting
        '
        Me.mniSetting.Index = 1
        Me.mniSetting.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mniSetting_Mail, Me.mniSetting_ResultLines, Me.mniSetting_Sep1, Me.mniSetting_ShowWindow, Me.mniSetting_TopMost, Me.mniSetting_HideMode, Me.mniSetting_Sep2, Me.mniSetting_AutoStart})
        Me.mniSetting.Text = "設定(&S)"
        '
        'mniSetting_Mail
        '
        Me.mniSetting_Mail.Index = 0
        Me.mniSetting_Mail.Text = "メールアドレスの変更(&M)"
        Me.mniSetting_Mail.Visible = False
        '
        'mniSetting_ResultLines
        '
        Me.mniSetting_ResultLines.Index = 1
        Me.mniSetting_ResultLines.Text = "履歴表示件数の変更(&L)"
        '
        'mniSetting_Sep1
        '
        Me.mniSetting_Sep1.Index = 2
        Me.mniSetting_Sep1.Text = "-"
        '
        'mniSetting_ShowWindow
        '
        Me.mniSetting_ShowWindow.Index = 3
        Me.mniSetting_ShowWindow.Text = "起動時にウィンドウを表示(&S)"
        '
        'mniSetting_TopMost
        '
        Me.mniSetting_TopMost.Index = 4
        Me.mniSetting_TopMost.Text = "ウィンドウを常に手前に表示(&T)"
        '
        'mniSetting_HideMode
        '
        Me.mniSetting_HideMode.Index = 5
        Me.mniSetting_HideMode.Text = "ツールの常駐(&R)"
        Me.mniSetting_HideMode.Visible = False
        '
        'mniSetting_Sep2
        '
        Me.mniSetting_Sep2.Index = 6
        Me.mniSetting_Sep2.Text = "-"
        '
        'mniSetting_AutoStart
        '
        Me.mniSetting_AutoStart.Index = 7
        Me.mniSetting_AutoStart.Text = "起動時に自動コピーを開始(&A)"
        '
        'mniHelp
        '
        Me.mniHelp.Index = 2
        Me.mniHelp.Text = "ヘルプ(&H)"
        '
        'tmResetChain
        '
        Me.tmResetChain.Interval = 30000
        '
        'tmRestart
        '
        Me.tmRestart.Interval = 1800000
        '
        'imgTask
        '
        Me.imgTask.ImageSize = New System.Drawing.Size(16, 16)
        Me.imgTask.ImageStream = CType(resources.GetObject("imgTask.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgTask.TransparentColor = System.Drawing.Color.Transparent
        '
        'chkCopy
        '
        Me.chkCopy.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkCopy.ImageIndex = 3
        Me.chkCopy.ImageList = Me.imgTask
        Me.chkCopy.Location = New System.Drawing.Point(4, 4)
        Me.chkCopy.Name = "chkCopy"
        Me.chkCopy.Size = New System.Drawing.Size(24, 24)
        Me.chkCopy.TabIndex = 0
        '
        'imgStamp
        '
        Me.imgStamp.ImageSize = New System.Drawing.Size(24, 16)
        Me.imgStamp.ImageStream = CType(resources.GetObject("imgStamp.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imgStamp.TransparentColor = System.Drawing.Color.Transparent
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(384, 334)
        Me.Controls.Add(Me.chkCopy)
        Me.Controls.Add(Me.tabHistory)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.txtKeyword)
        Me.Controls.Add(Me.btnMemo)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mnuMain
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.Text = "買い物便利ツール（３億商品価格比較）"
        Me.tabHistory.ResumeLayout(False)
        Me.tbpSearch.ResumeLayout(False)
        Me.pnlAction.ResumeLayout(False)
        Me.pnlImages.ResumeLayout(False)
        Me.pnlPages.ResumeLayout(False)
        Me.tbpMemo.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
