Public Class RTBdoublebuff
    Inherits RichTextBox

    Public Sub New()
        MyBase.New()
        ' Paints through an off-screen buffer to reduce flicker while the text is redrawn.
        MyBase.DoubleBuffered = True
    End Sub
End Class
