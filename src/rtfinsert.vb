' Rebuilds the line a keystroke changes in a rich text code box, or the two lines that Backspace
' or Delete joins, and splits the RTF markup around the new plain text. getlinetoedit first lets
' removemarked delete any selection. It then has an rtbpos locate the affected range in the plain
' text (textstart, textend) and in the RTF (startposrtf, endposrtf). It applies the key, collapses
' whitespace, writes the whole new plain text to form.txt and moves the caret index to match. It
' returns prefix, suffix and escaped line text as an rtfandline, after passing each touched line
' found in form.deflines to form.defremover.
Imports System.Text.RegularExpressions
Module rtfinsert
    ''' <summary>
    ''' Must be assigned before getlinetoedit or removemarked runs, since both read deflines and
    ''' call defremover, and getlinetoedit writes txt.
    ''' </summary>
    Public form As Form1
    ''' <summary>
    ''' Shared across calls, so any field that a branch of getpositions leaves unset keeps its value
    ''' from the previous keystroke.
    ''' </summary>
    Dim rtbposinst As New rtbpos
    ''' <summary>
    ''' str is the typed text, vbCr for Enter, or the markers "back" and "del"; selectionstart is
    ''' the caret index in the plain text and is moved to where the caret belongs in the rewritten
    ''' text.
    ''' </summary>
    Public Function getlinetoedit(ByRef rtbcode As RTBdoublebuff,
                              ByRef selectionstart As Integer, str As String) As rtfandline
        Dim strt As String = ""
        Dim restoftext As String = ""
        Dim amountremovedstart As Integer = 0
        Dim amountremovedend As Integer = 0
        ' When text is selected, deleting it is the whole edit, so Backspace or Delete must not
        ' remove a further character.
        If removemarked(rtbcode, strt, restoftext) Then
            If str = "back" OrElse str = "del" Then
                str = ""
            End If
        End If
        ' The two counters are offsets around the caret: -1 cuts one character before it, and 1
        ' skips one character after it.
        If str = "back" Then
            amountremovedstart = -1
        End If
        If str = "del" Then
            amountremovedend = 1
        End If
        If amountremovedstart = -1 OrElse amountremovedend = 1 Then
            str = ""
        End If
        rtbposinst.getpositions(restoftext, strt, selectionstart, str = vbCr,
                                amountremovedstart = -1, amountremovedend = 1)
        ' At the very start nothing precedes the caret, and at the range end nothing follows it,
        ' so the offset is cancelled there.
        If selectionstart = 0 OrElse selectionstart = rtbposinst.textstart Then
            amountremovedstart = 0
        End If
        If selectionstart = restoftext.Length OrElse selectionstart = rtbposinst.textend Then
            amountremovedend = 0
        End If
        Dim Startchars As String = (restoftext.Substring(
                rtbposinst.textstart, rtbposinst.textend - rtbposinst.textstart))
        ' Pressing Enter at the end of a line leaves that line's text unchanged, so only in that
        ' case are its definition entries kept.
        If str <> vbCr Then
            For Each line As String In Startchars.Split(vbLf)
                If form.deflines.Contains(line) Then
                    form.defremover(line)
                End If
            Next
        ElseIf selectionstart <> rtbposinst.textend Then
            For Each line As String In Startchars.Split(vbLf)
                If form.deflines.Contains(line) Then
                    form.defremover(line)
                End If
            Next
        End If
        ' For Backspace, textstart is the start of the previous line, and selectionstartinline is
        ' measured from it, so it indexes Startchars directly.
        If amountremovedstart = -1 AndAlso (Startchars.Substring(rtbposinst.selectionstartinline - 1, 1)) =
                vbTab AndAlso selectionstart > 1 Then
            amountremovedstart = -2
        End If
        If amountremovedend = 1 AndAlso rtbposinst.selectionstartinline + 2 <= Startchars.Length _
                AndAlso Startchars(rtbposinst.selectionstartinline) = ControlChars.Tab Then
            amountremovedend = 2
        End If
        ' Example: text "ab\ncd", Backspace with caret 4 gives textstart 0, so startline is "ab\n"
        ' and Startchars becomes "ab\nd", removing the c.
        Dim startline As String = (Left(Startchars, selectionstart -
                                        rtbposinst.textstart + amountremovedstart))
        Startchars = startline & str & Startchars.Substring(selectionstart -
                                                            rtbposinst.textstart + amountremovedend)
        ' A single typed character sits before the caret, so it is counted in startline for the
        ' caret shift computed below.
        If str.Length = 1 Then
            startline &= str(0)
        End If
        selectionstart += amountremovedstart
        Dim changedline As String = startline
        Dim newtext As String = Startchars
        ' changedline goes through the same whitespace rules as newtext, so its change in length
        ' tells how far the caret moves.
        changedline = Regex.Replace(changedline, "(^(?:[\t ])+| (?= ))", "", RegexOptions.Multiline)
        newtext = Regex.Replace(newtext, "(^(?:[\t ])+| (?= ))", "", RegexOptions.Multiline)
        newtext = Regex.Replace(newtext, "([\n\r]) ", "$1")
        changedline = Regex.Replace(changedline, "([\n\r]) ", "$1")
        newtext = Regex.Replace(newtext, "\t$", "", RegexOptions.Multiline)
        ' Every run of tabs and spaces becomes one space, and a space at the very start of the
        ' string is dropped.
        changedline = Regex.Replace(changedline, "(\t+ +| +\t+|\t+| +)", " ")
        changedline = Regex.Replace(changedline, "^ ", "")
        newtext = Regex.Replace(newtext, "(\t+ +| +\t+|\t+| +)", " ")
        newtext = Regex.Replace(newtext, "^ ", "")
        ' The plain text outside the edited range is kept as it was, and only the range is
        ' swapped.
        form.txt = (Left(restoftext, rtbposinst.textstart)) & newtext & restoftext.Substring(rtbposinst.textend)

        If str.Length > 1 Then
            str = Regex.Replace(str, "(^(?:[\t ])+| (?= ))", "", RegexOptions.Multiline)
            str = Regex.Replace(str, "([\n\r]) ", "$1")
            str = Regex.Replace(str, "^ ", "")
        End If
        ' Example: typing "x" after "  ab" gives startline "  abx" and changedline "abx", so the
        ' caret moves by 1 + 3 - 5 = -1, landing right after the x.
        selectionstart += str.Length + changedline.Length - startline.Length
        ' Backslashes are doubled because the line is spliced into RTF, where a bare backslash
        ' starts a control word.
        newtext = newtext.Replace("\", "\\")
        ' The prefix keeps the markup up to the point startposrtf marks; the suffix starts at the
        ' "\par" that closes the range, or near the final brace.
        Dim rtfstart1 As String = (Left(strt, rtbposinst.startposrtf))
        Dim rtfend1 As String = strt.Substring(rtbposinst.endposrtf)
        Return New rtfandline(rtfstart1, rtfend1, newtext)
    End Function
    ''' <summary>
    ''' Carries the RTF before and after an edited range together with its new plain text, so the
    ''' caller can rebuild the document markup.
    ''' </summary>
    Public Class rtfandline
        Public rtfstart As String
        Public rtfend As String
        Public textline As String
        Public sHeader As String
        Public sRtfstartlow As String
        Public sRtfendlow As String
        Public sTextlinelow As String
        Public Sub New(ByRef startrtf As String,
                       ByRef endrtf As String,
                       ByRef linetext As String)
            rtfstart = startrtf
            rtfend = endrtf
            textline = linetext

        End Sub

        ''' <summary>
        ''' Fills the lowercase copies from the current values, so it must be called again after any
        ''' of them changes.
        ''' </summary>
        Public Sub generatelow()
            sRtfstartlow = rtfstart.ToLower
            sTextlinelow = textline.ToLower
            sRtfendlow = rtfend.ToLower
        End Sub

        Public ReadOnly Property completestr As String
            Get
                Dim space As Boolean = False
                ' A final space or backslash on the prefix is dropped before the text is joined.
                If rtfstart(rtfstart.Length - 1) = " " OrElse rtfstart(rtfstart.Length - 1) = "\" Then
                    space = True
                End If
                If space Then
                    Return rtfstart.Substring(0, rtfstart.Length - 1) & textline & rtfend
                Else
                    Return rtfstart + textline + rtfend
                End If
            End Get
        End Property
    End Class
    ''' <summary>
    ''' textstart and textend are zero-based plain-text indexes, startposrtf and endposrtf are RTF
    ''' offsets, and selectionstartinline is the caret offset from textstart.
    ''' </summary>
    Public Class rtbpos
        Public startposrtf As Integer
        Public endposrtf As Integer
        Public textstart As Integer
        Public textend As Integer
        Public selectionstartinline As Integer

        ''' <summary>
        ''' Backspace and Delete go to their own variants, which widen the range to a neighbouring
        ''' line.
        ''' </summary>
        Public Sub getpositions(ByRef text As String, ByRef rtf As String,
                                ByRef selectionstart As Integer, enter As Boolean, backspace As Boolean,
                                del As Boolean)
            If backspace Then
                getpositionsback(text, rtf, selectionstart)
            ElseIf del Then
                getpositionsdel(text, rtf, selectionstart)
            Else
                Dim parexp As String = "\par" & vbLf
                If selectionstart > 0 Then
                    Dim parcount As Integer = 0
                    ' InStrRev gives the one-based position of the last line feed at or before the
                    ' caret, which equals the zero-based start of the caret's line, or 0 on the
                    ' first line.
                    Dim textpointer As Integer = InStrRev(text, vbLf, selectionstart)
                    textstart = textpointer
                    ' Counting line feeds back to the start gives the line index; for text
                    ' "ab\ncd" and caret 4 that gives textstart 3 and parcount 1.
                    While textpointer > 0
                        parcount += 1
                        textpointer = If(textpointer > 1, InStrRev(text, vbLf, textpointer - 1), 0)
                    End While
                    ' The one-based search starting at the caret's own character gives the
                    ' zero-based index of the line's closing line feed once 1 is subtracted, or -1
                    ' on the last line.
                    textend = InStr(selectionstart + 1, text, vbLf) - 1
                    selectionstartinline = selectionstart - textstart
                    startposrtf = InStr(rtf, "\fs")
                    ' The markup of line n starts after the n-th "\par" plus line feed following the
                    ' first \fs.
                    For i As Integer = 0 To parcount - 1
                        startposrtf = InStr(startposrtf + 1, rtf, parexp)
                    Next
                    endposrtf = InStr(startposrtf + 1, rtf, parexp) - 1
                    ' InStr positions are one-based, so adding 4 moves past all five characters of
                    ' "\par" and its line feed in zero-based terms.
                    startposrtf += 4
                Else
                    startposrtf = InStr(rtf, "\fs")
                    Dim endpos As Integer = InStr(1, rtf, parexp) - 1

                    ' When the RTF has no "\par" the end becomes 0 here, so the closing-brace
                    ' fallback below is not reached on this path.
                    If endpos <> -1 Then
                        endposrtf = endpos
                    Else
                        endposrtf = 0
                    End If
                    startposrtf += 4
                    textstart = 0
                    textend = InStr(1, text, vbLf) - 1
                End If
                ' The last line has no closing line feed, so it runs to the end of the text.
                If textend = -1 Then
                    textend = text.Length
                End If
                If endposrtf = -1 Then
                    ' Without a following "\par", the range ends just before the last closing
                    ' brace of the RTF.
                    endposrtf = InStrRev(rtf, "}") - 1
                End If
            End If
        End Sub
        ''' <summary>
        ''' Moves textstart and startposrtf back one line so that a backspace can join two lines,
        ''' while both ends stay with the caret's line.
        ''' </summary>
        Public Sub getpositionsback(ByRef text As String, ByRef rtf As String, ByRef selectionstart As Integer)
            Dim parexp As String = "\par" & vbLf
            If selectionstart > 0 Then
                Dim parcount As Integer = 0
                Dim textpointer As Integer = InStrRev(text, vbLf, selectionstart)
                textstart = textpointer
                'FINDS STUFF BEFORE
                While textpointer > 0
                    parcount += 1
                    textpointer = If(textpointer > 1, InStrRev(text, vbLf, textpointer - 1), 0)
                End While
                Dim paramount As Integer = parcount
                ' For caret 4 in "ab\ncd", textstart falls from 3 to 0 and no "\par" markers are
                ' skipped in the RTF.
                If paramount > 0 Then
                    textpointer = If(textstart > 1, InStrRev(text, vbLf, textstart - 1), 0)
                    textstart = textpointer
                    paramount -= 1
                End If
                textend = InStr(selectionstart + 1, text, vbLf) - 1
                selectionstartinline = selectionstart - textstart
                startposrtf = InStr(rtf, "\fs")
                For i As Integer = 0 To paramount - 1
                    startposrtf = InStr(startposrtf + 1, rtf, parexp)
                Next
                endposrtf = InStr(startposrtf + 1, rtf, parexp) - 1
                ' The end first lands at the close of the previous line, so it is pushed one
                ' "\par" further to cover the caret's line too.
                If parcount > 0 AndAlso endposrtf <> -1 Then
                    endposrtf = InStr(endposrtf + 2, rtf, parexp) - 1
                End If

                startposrtf += 4
            Else
                startposrtf = InStr(rtf, "\fs")
                Dim endpos As Integer = InStr(1, rtf, parexp) - 1

                If endpos <> -1 Then
                    endposrtf = endpos
                Else
                    endposrtf = 0
                End If
                startposrtf += 4
                textstart = 0
                textend = InStr(1, text, vbLf) - 1
            End If
            If textend = -1 Then
                textend = text.Length
            End If
            If endposrtf = -1 Then
                endposrtf = InStrRev(rtf, "}") - 1

            End If
        End Sub
        ''' <summary>
        ''' When the caret sits on a line feed that is not the last character, both ends are pushed
        ''' one line further so Delete can pull in the next line.
        ''' </summary>
        Public Sub getpositionsdel(ByRef text As String, ByRef rtf As String, ByRef selectionstart As Integer)
            Dim parexp As String = "\par" & vbLf

            If selectionstart > 0 Then
                Dim parcount As Integer = 0
                Dim textpointer As Integer = InStrRev(text, vbLf, selectionstart)
                textstart = textpointer
                While textpointer > 0
                    parcount += 1
                    textpointer = If(textpointer > 1, InStrRev(text, vbLf, textpointer - 1), 0)
                End While
                textend = InStr(selectionstart + 1, text, vbLf) - 1
                If selectionstart + 1 < text.Length AndAlso text(selectionstart) = ControlChars.Lf _
                            AndAlso textend <> -1 Then
                    textend = InStr(textend + 2, text, vbLf) - 1
                End If
                startposrtf = InStr(rtf, "\fs")
                For i As Integer = 0 To parcount - 1
                    startposrtf = InStr(startposrtf + 1, rtf, parexp)
                Next
                endposrtf = InStr(startposrtf + 1, rtf, parexp) - 1
                If selectionstart + 1 < text.Length AndAlso text(selectionstart) = ControlChars.Lf AndAlso endposrtf _
                            <> -1 Then
                    endposrtf = InStr(endposrtf + 2, rtf, parexp) - 1
                End If
                startposrtf += 4
            Else
                startposrtf = InStr(rtf, "\fs")
                Dim endpos As Integer = InStr(1, rtf, parexp) - 1

                If endpos <> -1 Then
                    endposrtf = endpos
                Else
                    ' Here a missing "\par" leaves -1, which the fallback below turns into the
                    ' position before the last closing brace.
                    endposrtf = -1
                End If
                startposrtf += 4
                textstart = 0
                textend = InStr(1, text, vbLf) - 1
            End If
            ' Set after both branches, so it is refreshed even when the caret is at 0.
            selectionstartinline = selectionstart - textstart
            If textend = -1 Then
                textend = text.Length
            End If
            If endposrtf = -1 Then
                endposrtf = InStrRev(rtf, "}") - 1
            End If
        End Sub
    End Class


    ''' <summary>
    ''' Always fills rtf and text from the box. With a selection, it removes the selection from
    ''' text, replaces the RTF of the lines it touches with one "\par", reports their definition
    ''' lines and returns True.
    ''' </summary>
    Private Function removemarked(ByRef rtbcode As RTBdoublebuff,
                                ByRef rtf As String, ByRef text As String) As Boolean
        If rtbcode.SelectionLength > 0 Then


            Dim str As String = rtbcode.Text.Substring(rtbcode.SelectionStart, rtbcode.SelectionLength)
            text = rtbcode.Text
            rtf = rtbcode.Rtf
            Dim rtbposinst As New rtbpos
            ''need to do this stuff regardless whether enter is pressed or not
            If InStr(str, vbLf) Then
                Dim rtbposfinish As New rtbpos
                rtbposinst.getpositions(text, rtf, rtbcode.SelectionStart, False, False, False)
                rtbposfinish.getpositions(text, rtf, rtbcode.SelectionStart + rtbcode.SelectionLength, False, False,
                    False)

                Dim startchars As String = (text.Substring(rtbposinst.textstart, rtbposfinish.textend - rtbposinst.textstart))

                rtf = Left(rtf, rtbposinst.startposrtf) & "\par" & rtf.Substring(rtbposfinish.endposrtf)
                For Each line As String In startchars.Split(vbLf)
                    If form.deflines.Contains(line) Then
                        form.defremover(line)
                    End If
                Next

            Else
                rtbposinst.getpositions(text, rtf, rtbcode.SelectionStart, False, False, False)

                Dim startchars As String = (text.Substring(rtbposinst.textstart, rtbposinst.textend - rtbposinst.textstart))
                ' Within one line, only an exact match of the whole line is removed from the
                ' definitions.
                If form.deflines.Contains(startchars) Then
                    form.defremover(startchars)
                End If
            End If
            text = text.Remove(rtbcode.SelectionStart, rtbcode.SelectionLength)
            Return True

        Else
            text = rtbcode.Text
            rtf = rtbcode.Rtf
            Return False
        End If
    End Function
End Module
Public Enum types As Byte 'don't change these values!!
    manconstID = 1
    instructionID = 2
    tasmctrlID = 3
    commentID = 4
End Enum
''' <summary>
''' Byte-backed kinds of undo step; del and back share names with the markers getlinetoedit accepts.
''' </summary>
Public Enum undotypes As Byte
    letters = 1
    others = 2
    del = 3
    back = 4
End Enum
