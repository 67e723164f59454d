''' <summary>
''' The dialog value runs from 10 to 5000, starting at 10.
''' </summary>
Public Class frmInputNumeric

    Public Sub New()
        MyBase.New()

        'この呼び出しは Windows フォーム デザイナで必要です。
        InitializeComponent()

    End Sub

End Class
