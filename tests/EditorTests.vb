Imports System.Reflection

Friend Module Editor
    ''' <summary>
    ''' A main window with its handles made and the default Options applied as at start, without
    ''' Load (which reads asm.config).
    ''' </summary>
    Function NewEditor() As Form1
        Dim f As New Form1
        Dim h As IntPtr = f.Handle
        f.rtbcode.colors = f.opt.colors
        f.rtbcode.Font = f.opt.font
        Return f
    End Function

    ''' <summary>
    ''' Raises KeyDown on the editor as a key press does.
    ''' </summary>
    Sub Press(f As Form1, key As Keys)
        GetType(Control).GetMethod("OnKeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.rtbcode, {New KeyEventArgs(key)})
    End Sub

    ''' <summary>
    ''' Raises KeyPress on the editor for each character, as typing does.
    ''' </summary>
    Sub Type(f As Form1, text As String)
        For Each c As Char In text
            GetType(Control).GetMethod("OnKeyPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f.rtbcode, {New KeyPressEventArgs(c)})
        Next
    End Sub

    ''' <summary>
    ''' The colour of one character; the selection stays as it was.
    ''' </summary>
    Function ColorAt(f As Form1, index As Integer) As Color
        Dim start As Integer = f.rtbcode.SelectionStart, length As Integer = f.rtbcode.SelectionLength
        f.rtbcode.Select(index, 1)
        ColorAt = f.rtbcode.SelectionColor
        f.rtbcode.Select(start, length)
    End Function

    Function Colour(f As Form1, key As String) As Color
        Return CType(f.opt.colors(key), colr).color
    End Function

    Function Plain(f As Form1, index As Integer) As Boolean
        Dim c As Color = ColorAt(f, index)
        Return c.R = 0 AndAlso c.G = 0 AndAlso c.B = 0
    End Function
End Module

Public Class EditorTests
    <Fact>
    Public Sub TypingNormalisesSpacingAndColoursEachWord()
        Dim f = NewEditor()
        Type(f, "  ld   a,5 ; load")
        Assert.Equal("ld a,5 ; load", f.rtbcode.Text)
        Assert.Equal(13, f.rtbcode.SelectionStart)
        Assert.Equal(Colour(f, "instr"), ColorAt(f, 0))
        Assert.True(Plain(f, 3))
        Assert.Equal(Colour(f, "comm"), ColorAt(f, 12))
        Type(f, vbCr & ".org 100h")
        Assert.Equal("ld a,5 ; load" & vbLf & ".org 100h", f.rtbcode.Text)
        Assert.Equal(Colour(f, "tasm"), ColorAt(f, 14))
        ' The line above, not touched by this edit, keeps its colours.
        Assert.Equal(Colour(f, "instr"), ColorAt(f, 1))
        Assert.Equal(Colour(f, "comm"), ColorAt(f, 8))
        Assert.Equal(f.rtbcode.Text, f.txt.Replace(vbCr, vbLf))
        ' Braces are text, also at the end of a line that later edits cut out and put back.
        Type(f, vbCr & "ld a,{b} ; {x}" & vbCr & "nop")
        Assert.Equal("ld a,5 ; load" & vbLf & ".org 100h" & vbLf & "ld a,{b} ; {x}" & vbLf & "nop", f.rtbcode.Text)
    End Sub

    <Fact>
    Public Sub EditingKeysLeaveTheRightTextAndCaret()
        Dim f = NewEditor()
        Type(f, "ld a,5")
        Press(f, Keys.Back)
        Assert.Equal("ld a,", f.rtbcode.Text)
        f.rtbcode.SelectionStart = 0
        Press(f, Keys.Delete)
        Assert.Equal("d a,", f.rtbcode.Text)
        Assert.Equal(0, f.rtbcode.SelectionStart)
        ' Enter splits the line; Backspace at the start of the next line joins them again.
        f.rtbcode.SelectionStart = 2
        Type(f, vbCr)
        Assert.Equal("d " & vbLf & "a,", f.rtbcode.Text)
        Assert.Equal(3, f.rtbcode.SelectionStart)
        Press(f, Keys.Back)
        Assert.Equal("d a,", f.rtbcode.Text)
        Assert.Equal(2, f.rtbcode.SelectionStart)
        ' Delete at the end of a line joins the next one.
        Type(f, vbCr)
        f.rtbcode.SelectionStart = 2
        Press(f, Keys.Delete)
        Assert.Equal("d a,", f.rtbcode.Text)
        Clipboard.SetText("nop" & vbLf & "  ret")
        Press(f, Keys.Control Or Keys.V)
        Assert.Equal("d nop" & vbLf & "reta,", f.rtbcode.Text)
        Assert.Equal(9, f.rtbcode.SelectionStart)
        Assert.Equal(Colour(f, "instr"), ColorAt(f, 2))
        ' A selection over a line break is cut whole.
        f.rtbcode.Select(2, 5)
        Press(f, Keys.Control Or Keys.X)
        Assert.Equal("nop" & vbLf & "r", Clipboard.GetText)
        Assert.Equal("d eta,", f.rtbcode.Text)
        Assert.Equal(2, f.rtbcode.SelectionStart)
    End Sub

    <Fact>
    Public Sub AnEmptyFirstLineLeavesTheLinesBelowEditable()
        Dim f = NewEditor()
        Type(f, vbCr & "nop")
        Assert.Equal(vbLf & "nop", f.rtbcode.Text)
        Assert.Equal(4, f.rtbcode.SelectionStart)
        Assert.Equal(Colour(f, "instr"), ColorAt(f, 1))
        f.rtbcode.SelectionStart = 1
        Press(f, Keys.Delete)
        Assert.Equal(vbLf & "op", f.rtbcode.Text)
        Assert.Equal(1, f.rtbcode.SelectionStart)
        ' Backspace at the start of line 2 joins it to the empty line 1.
        Press(f, Keys.Back)
        Assert.Equal("op", f.rtbcode.Text)
        Assert.Equal(0, f.rtbcode.SelectionStart)
    End Sub

    <Fact>
    Public Sub ManifestConstantIsColouredUntilItsLineGoes()
        Dim f = NewEditor()
        Type(f, "FOO .equ 3" & vbCr & "ld b,FOO")
        Assert.Equal(Colour(f, "man"), ColorAt(f, 16))
        Assert.Equal(Colour(f, "man"), ColorAt(f, 0))
        Assert.Equal(Colour(f, "tasm"), ColorAt(f, 5))
        Assert.Contains("FOO .equ 3", f.deflines)
        Type(f, vbCr & "FOO .equ 4")
        Assert.Equal("Double declaration of FOO.", f.tsCompileinfo.Text)
        ' Deleting the defining line forgets FOO; the next edit of its use shows it plain.
        f.rtbcode.Select(0, 11)
        Press(f, Keys.Delete)
        Assert.Equal("ld b,FOO" & vbLf & "FOO .equ 4", f.rtbcode.Text)
        Assert.Empty(f.deflines)
        f.rtbcode.Select(8, 0)
        Type(f, " ")
        Press(f, Keys.Back)
        Assert.True(Plain(f, 6))
        Type(f, vbCr & "#define BAR 5" & vbCr & "ld a,BAR")
        Assert.Equal(Colour(f, "man"), ColorAt(f, f.rtbcode.Text.IndexOf("a,BAR") + 2))
        Assert.Equal(Colour(f, "tasm"), ColorAt(f, 9))
    End Sub

    <Fact>
    Public Sub CtrlBackspaceAndCtrlDeleteRemoveAWord()
        Dim f = NewEditor()
        ' In an empty editor there is no word to remove, and typing goes on.
        Press(f, Keys.Control Or Keys.Back)
        Assert.Equal("", f.rtbcode.Text)
        Type(f, "ld a,5 ; load")
        Assert.Equal(Colour(f, "instr"), ColorAt(f, 0))
        Press(f, Keys.Control Or Keys.Back)
        Assert.Equal("ld a,5 ;", f.rtbcode.Text)
        Assert.Equal(8, f.rtbcode.SelectionStart)
        f.rtbcode.SelectionStart = 0
        Press(f, Keys.Control Or Keys.Delete)
        Assert.Equal("a,5 ;", f.rtbcode.Text)
        Assert.Equal(0, f.rtbcode.SelectionStart)
    End Sub

    <Fact>
    Public Sub UndoBringsBackTextColoursSelectionAndConstants()
        Dim f = NewEditor()
        Type(f, "FOO .equ 3" & vbCr & "ld a,FOO")
        f.rtbcode.Select(0, 11)
        Press(f, Keys.Delete)
        Assert.Empty(f.deflines)
        f.UndoToolStripMenuItem.PerformClick()
        Assert.Equal("FOO .equ 3" & vbLf & "ld a,FOO", f.rtbcode.Text)
        Assert.Equal(0, f.rtbcode.SelectionStart)
        Assert.Equal(11, f.rtbcode.SelectionLength)
        Assert.Equal(Colour(f, "man"), ColorAt(f, 16))
        Assert.Equal(Colour(f, "instr"), ColorAt(f, 11))
        Assert.Contains("FOO .equ 3", f.deflines)
        Assert.Equal(f.rtbcode.Text, f.txt)
        ' The typed letters are one step, the Enter before them another.
        f.rtbcode.Select(f.rtbcode.TextLength, 0)
        Type(f, vbCr & "nop")
        f.UndoToolStripMenuItem.PerformClick()
        Assert.Equal("FOO .equ 3" & vbLf & "ld a,FOO" & vbLf, f.rtbcode.Text)
        f.UndoToolStripMenuItem.PerformClick()
        Assert.Equal("FOO .equ 3" & vbLf & "ld a,FOO", f.rtbcode.Text)
    End Sub
End Class
