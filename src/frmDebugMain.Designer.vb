<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmDebugMain
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents lblClipBoard As System.Windows.Forms.Label

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblClipBoard = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'lblClipBoard
        '
        Me.lblClipBoard.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblClipBoard.Location = New System.Drawing.Point(0, 0)
        Me.lblClipBoard.Name = "lblClipBoard"
        Me.lblClipBoard.Size = New System.Drawing.Size(352, 94)
        Me.lblClipBoard.TabIndex = 0
        '
        'frmDebugMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.ClientSize = New System.Drawing.Size(352, 94)
        Me.Controls.Add(Me.lblClipBoard)
        Me.Name = "frmDebugMain"
        Me.Text = "ダハ3億商品検索(簡易版)"
        Me.ResumeLayout(False)

    End Sub

End Class
