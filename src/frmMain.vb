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
End Class
