''' <summary>
''' An about dialog that appends the global gVersion to the version label; the link and help button
''' open web pages with the shell, and any failure to launch is ignored.
''' </summary>
Public Class frmAbort

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

        'InitializeComponent() 呼び出しの後で初期化を追加します。

    End Sub

    Private Sub frmAbort_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.lblVer.Text &= gVersion.ToString
    End Sub

    Private Sub linkWebSite_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles linkWebSite.Click
        Try
            ' Set before launching, so the link shows as visited even when the launch fails.
            Me.linkWebSite.LinkVisited = True
            System.Diagnostics.Process.Start("https://www.shop-tool.example/")
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            System.Diagnostics.Process.Start("https://www.shop-tool.example/software/help.html")
        Catch ex As Exception
        End Try
    End Sub

End Class
