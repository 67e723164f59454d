''' <summary>
''' A TextBox that raises TextPaste for each WM_PASTE message before passing it to the base handler,
''' so handlers run while Text still lacks the pasted content.
''' </summary>
Public Class clsExtTextBox
    Inherits System.Windows.Forms.TextBox

    Public Event TextPaste As TextPasteHandler

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        Const WM_PASTE As Integer = &H302

        Select Case m.Msg
            Case WM_PASTE
                RaiseEvent TextPaste(Me, New EventArgs())
        End Select

        MyBase.WndProc(m)
    End Sub

    Public Delegate Sub TextPasteHandler(ByVal sender As Object, ByVal e As EventArgs)
End Class
