Namespace UserDefault.USER
    ' The view port: one window holding the picture box that the frames are drawn onto.
    Public Class cUserDefault
        Public MYFASTVGAANIMATION As New cFastVGAAnimation
        Private ViewPort As Form
        Private PictureBox As PictureBox
        Private PictureG As Graphics

        Public Sub ShowViewPort()
            PictureBox = New PictureBox With {.Size = New Size(640, 480)}
            ViewPort = New Form With {.Text = "MK-DOS", .ClientSize = PictureBox.Size}
            ViewPort.Controls.Add(PictureBox)
            ' DoEvents lets the new window process its pending messages so it is on screen before
            ' drawing begins.
            ViewPort.Show() : DoEvents()
            ' Drawing through this Graphics goes straight onto the control and is not kept when
            ' the control repaints itself.
            PictureG = PictureBox.CreateGraphics()
        End Sub

        Public Function GetPictureBox() As PictureBox
            Return PictureBox
        End Function

        Public Function GetPictureG() As Graphics
            Return PictureG
        End Function

        Public Sub DoEvents()
            Application.DoEvents()
        End Sub

        ' TRUE once the window has been closed.
        Public Function CheckViewPort() As Boolean
            ' Pending messages are handled first, since a shown form that is closed is only
            ' disposed while its close message is processed.
            DoEvents()
            Return ViewPort.IsDisposed
        End Function

        Public Sub DeleteViewPort()
            PictureG.Dispose() : ViewPort.Dispose()
        End Sub
    End Class
End Namespace
