Public Class frmNotSelect

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Me.Close()
    End Sub

    Private Sub frmNotSelect_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Draws the system Information icon onto a 32x32 bitmap; on failure the picture box
            ' stays empty.
            Dim bmpForm As New Bitmap(32, 32)
            Dim g As Graphics = Graphics.FromImage(bmpForm)
            g.DrawIcon(System.Drawing.SystemIcons.Information, 0, 0)
            g.Dispose()

            Me.PictureBox1.Image = bmpForm

        Catch ex As Exception

        End Try
    End Sub
End Class
