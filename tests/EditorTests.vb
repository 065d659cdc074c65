Public Class EditorTests
    Private Function NewEditor() As Form1
        Dim f As New Form1
        Dim h As IntPtr = f.Handle
        f.opt.font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
        f.rtbcode.colors = f.opt.colors
        f.rtbcode.Font = f.opt.font
        Return f
    End Function

    Private Sub Type(f As Form1, text As String)
        For Each c As Char In text
            f.analysetext(c)
        Next
    End Sub

    <Fact>
    Public Sub Debug()
        Dim f = NewEditor()
        Type(f, "ld a,5 ; load")
        f.analysetext(vbCr)
        Type(f, "FOO .equ 3")
        Console.WriteLine("[" & f.rtbcode.Text.Replace(vbLf, "|") & "] " & f.rtbcode.SelectionStart)
        Console.WriteLine(f.rtbcode.Rtf)
        f.analysetext(vbCr)
        Console.WriteLine("[" & f.rtbcode.Text.Replace(vbLf, "|") & "] " & f.rtbcode.SelectionStart)
        Type(f, "ld b,FOO")
        Console.WriteLine("[" & f.rtbcode.Text.Replace(vbLf, "|") & "] " & f.rtbcode.SelectionStart)
        Console.WriteLine(f.rtbcode.Rtf)
    End Sub
End Class
