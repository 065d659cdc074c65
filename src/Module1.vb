' Supports a RichTextBox-based code editor by pausing repaint, coloring and selecting ranges
' around the caret, saving and restoring scroll positions, building RTF color switches, and
' storing declared names. Declared names sit in an ArrayList of Collections indexed by the
' character code of each name's uppercased first letter. addctrltocol checks the form's text to
' tell a stale entry from a real second declaration. The form field must be set before
' addctrltocol runs, and saveScroll must come before restoreScroll because both use the one
' CursorPosition record.
Imports System.Runtime.InteropServices
Imports System.Text.RegularExpressions
Module Module1
    Public form As Form1

    Private Const WM_SETREDRAW As Integer = &HB
    Private Const SB_HORZ As Integer = &H0
    Private Const SB_VERT As Integer = &H1
    Private Const WM_VSCROLL As Integer = &H115
    Private Const WM_HSCROLL As Integer = &H114
    Private Const SB_THUMBPOSITION As Integer = 4

    ''' <summary>
    ''' There is one shared record, so each saveScroll overwrites the last one and restoreScroll
    ''' applies the latest save; only the scroll fields are used here.
    ''' </summary>
    Private CursorPosition As New cPosition

    Public Class cPosition
        Public Cursor, CurrentLine, LinePosition, xScroll, yScroll As Integer
    End Class

    ''' <summary>
    ''' Every call needs a matching startredraw, or the control stays frozen on screen.
    ''' </summary>
    Public Sub stopredraw(ByRef control As Control)
        SendMessage(control.Handle, WM_SETREDRAW, False, 0)
    End Sub

    Public Sub startredraw(ByRef control As Control)
        SendMessage(control.Handle, WM_SETREDRAW, True, 0)
    End Sub

    ''' <summary>
    ''' Works through the selection, so the caller's selection is left on this range afterwards.
    ''' </summary>
    Public Sub changecolor(ByRef rtb As RTBdoublebuff, ByVal start As Integer, ByVal len As Integer, ByVal color As Color)
        rtb.Select(start, len)
        rtb.SelectionColor = color
    End Sub

    ''' <summary>
    ''' Returns True only for a new key; an existing item is replaced by obj and, being re-added,
    ''' moves to the end of the collection's order.
    ''' </summary>
    Public Function addtocol(ByRef coll As Collection, ByRef obj As Object, ByVal key As String) As Boolean
        If coll.Contains(key) Then
            coll.Remove(key)
            coll.Add(obj, key)
            Return False
        Else
            coll.Add(obj, key)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Splits at each single character outside letters, digits, '_', '.', '#', '$' and '=', so
    ''' adjacent separators leave empty entries: "mov a, b" gives "mov", "a", "" and "b".
    ''' getseparators uses the same class with + and so returns just " " and ", " for that text.
    ''' </summary>
    Public Function splitinwords(ByVal textline As String) As String()
        Return System.Text.RegularExpressions.Regex.Split(textline, "[^\w.#_\$\d=]")
    End Function

    Public Function getseparators(ByVal textline As String) As MatchCollection
        Return System.Text.RegularExpressions.Regex.Matches(textline, "[^\w.#_\$\d=]+")
    End Function

    ''' <summary>
    ''' The bucket is the ArrayList entry at the character code of the uppercased first letter, so
    ''' "loop" goes to index 76; that entry must already be a Collection, and an empty name throws.
    ''' </summary>
    Public Function addtocol(ByRef ctrlsarl As ArrayList, ByRef ctrl1 As ctrl) As Boolean
        Dim coll As Collection = ctrlsarl.Item(Asc(ctrl1.name.ToUpper.Chars(0)))
        Return addctrltocol(coll, ctrl1, ctrl1.name)
    End Function

    Public Function removefromcol(ByRef ctrlsarl As ArrayList, ByRef ctrl1 As ctrl) As Boolean
        Dim coll As Collection = ctrlsarl.Item(Asc(ctrl1.name.ToUpper.Chars(0)))
        Return removefromcol(coll, ctrl1.name)
    End Function

    Public Function removefromcol(ByRef coll As Collection, ByVal key As String) As Boolean
        If coll.Contains(key) Then
            coll.Remove(key)
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' True means ctrl1 is now stored. A new key is added, and an existing entry with an empty
    ''' defstr is kept. An existing entry whose defstr no longer occurs as a whole line of form.txt
    ''' is stale and is replaced. One still present is replaced only by an identical defstr; a
    ''' different one is reported through form.doubledeclaration and rejected.
    ''' </summary>
    Public Function addctrltocol(ByRef coll As Collection, ByRef ctrl1 As ctrl, ByVal key As String) As Boolean
        If coll.Contains(key) Then
            Dim ctrltmp As ctrl = coll.Item(key)
            If ctrltmp.defstr.Length = 0 Then
                Return False
            End If
            ' Multiline lets ^ and $ in the pattern match at each line break, not only at the ends
            ' of the text.
            If Not Regex.IsMatch(form.txt, getregexforline(ctrltmp.defstr), RegexOptions.Multiline) Then
                coll.Remove(key)
                coll.Add(ctrl1, key)
                Return True
            Else
                If ctrltmp.defstr <> ctrl1.defstr Then
                    form.doubledeclaration(ctrl1.name)
                    Return False
                Else
                    coll.Remove(key)
                    coll.Add(ctrl1, key)
                    Return True
                End If
            End If
        Else
            coll.Add(ctrl1, key)
            Return True
        End If
    End Function

    ''' <summary>
    ''' Every regex metacharacter is escaped. The result matches defstr only as a whole line,
    ''' optionally followed by a ';' comment, so "a$+1" becomes "(^|\r)a\$\+1(\r|$|;)".
    ''' </summary>
    Public Function getregexforline(ByRef defstr As String) As String
        Dim str As New System.Text.StringBuilder(Regex.Escape(defstr))
        str.Insert(0, "(^|\r)")
        str.Append("(\r|$|;)")

        Return str.ToString
    End Function

    Public Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" ( _
    ByVal hWnd As IntPtr, _
    ByVal wMsg As Integer, _
    ByVal wParam As Boolean, _
    ByVal lParam As Integer _
    ) As Integer

    ''' <summary>
    ''' Returns "\cf" plus the colr number stored under the type's key and a space, e.g. "\cf3 " for
    ''' instructions with the default numbers from Options. Unlisted types get "", and a colors
    ''' Collection missing the key throws.
    ''' </summary>
    Public Function getstarttotype(ByVal id As types, ByRef colors As Collection) As String
        Select Case id
            Case types.manconstID
                Return "\cf" & CType(colors.Item("man"), colr).number & " "
            Case types.instructionID
                Return "\cf" & CType(colors.Item("instr"), colr).number & " "
            Case types.tasmctrlID
                Return "\cf" & CType(colors.Item("tasm"), colr).number & " "
            Case types.commentID
                Return "\cf" & CType(colors.Item("comm"), colr).number & " "
        End Select
        Return ""
    End Function
    ''' <summary>
    ''' Ends each span that getstarttotype opens with \cf0, the default color, and returns "" for
    ''' exactly the types where getstarttotype does, so the pair balances; colors is not read.
    ''' </summary>
    Public Function getendtotype(ByVal id As types, ByRef colors As Collection) As String
        Select Case id
            Case types.manconstID
                Return "\cf0 "
            Case types.instructionID
                Return "\cf0 "
            Case types.tasmctrlID
                Return "\cf0 "
            Case types.commentID
                Return "\cf0 "
        End Select
        Return ""
    End Function

    Public Sub saveScroll(ByRef ctrl As Control)
        CursorPosition.xScroll = GetScrollPos(ctrl.Handle, SB_HORZ)
        CursorPosition.yScroll = GetScrollPos(ctrl.Handle, SB_VERT)
    End Sub

    Public Sub restoreScroll(ByRef ctrl As Control)
        'restores the scroll postition
        SetScrollPos(ctrl.Handle, SB_HORZ, CursorPosition.xScroll, True)
        ' SetScrollPos only moves the thumb, and the posted SB_THUMBPOSITION message makes the
        ' control scroll its content. The position goes in the high word, so 37 gives 4 + 37 *
        ' 65536 = 2424836; the shift keeps 32768 and more from overflowing Integer. The messages
        ' are posted, so scrolling happens after this method returns.
        PostMessageA(ctrl.Handle, WM_HSCROLL, SB_THUMBPOSITION + (CursorPosition.xScroll << 16), 0)
        SetScrollPos(ctrl.Handle, SB_VERT, CursorPosition.yScroll, True)
        PostMessageA(ctrl.Handle, WM_VSCROLL, SB_THUMBPOSITION + (CursorPosition.yScroll << 16), 0)
    End Sub

    Private Declare Function GetScrollPos Lib "user32.dll" ( _
    ByVal hWnd As IntPtr, _
    ByVal nBar As Integer) As Integer

    Private Declare Function SetScrollPos Lib "user32.dll" ( _
    ByVal hWnd As IntPtr, _
    ByVal nBar As Integer, _
    ByVal nPos As Integer, _
    ByVal bRedraw As Boolean) As Integer

    Private Declare Function PostMessageA Lib "user32.dll" ( _
    ByVal hwnd As IntPtr, _
    ByVal wMsg As Integer, _
    ByVal wParam As Integer, _
    ByVal lParam As Integer) As Boolean


    ''' <summary>
    ''' With nothing selected, selects back from the caret to the nearest space, parenthesis, comma,
    ''' tab or line feed at least two places before the scan start, and the selection includes that
    ''' separator. In "ab cdef" with the caret at 7, the scan starts at 6 and stops at the space at
    ''' 2, selecting " cdef" (start 2, length 5). Without such a separator the selection starts at
    ''' 0.
    ''' </summary>
    Public Sub wordmatchback(ByRef rtbcode As RTBdoublebuff)
        With rtbcode
            If .SelectionLength = 0 Then
                Dim selend As Integer = .SelectionStart
                If .SelectionStart = .TextLength AndAlso .TextLength <> 0 Then
                    .SelectionStart -= 1
                End If
                Dim i As Integer = .SelectionStart
                Dim sel As String
                While i >= 0 AndAlso .TextLength <> 0
                    sel = CType(.Text.Chars(i), String)
                    Select Case sel
                        Case Chr(Keys.Space), "(", ")", ",", Chr(Keys.Tab), Chr(Keys.LineFeed)
                            If i < .SelectionStart - 1 Then
                                .SelectionStart = i
                                .SelectionLength = selend - i
                                Exit Sub
                            End If
                    End Select
                    i -= 1
                End While
                If i < 0 Then
                    i = 0
                End If
                .SelectionStart = i
                .SelectionLength = selend - i
            End If
        End With
    End Sub
    
    ''' <summary>
    ''' With nothing selected, selects from the caret up to, but not including, the first separator
    ''' more than one place past the scan start, so "mov ax" with the caret at 0 selects "mov". If
    ''' none is found, the For loop leaves i at TextLength and the selection runs to the end of the
    ''' text.
    ''' </summary>
    Public Sub wordmatchforward(ByRef rtbcode As RTBdoublebuff)
        With rtbcode
            If .SelectionLength = 0 Then
                Dim selstart As Integer = .SelectionStart
                Dim i As Integer
                If .SelectionStart = .TextLength AndAlso .TextLength <> 0 Then
                    .SelectionStart -= 1
                End If
                For i = .SelectionStart To .TextLength - 1
                    Select Case CType(.Text.Chars(i), String)
                        Case Chr(Keys.Space), "(", ")", ",", Chr(Keys.Tab), Chr(Keys.LineFeed)
                            If i > .SelectionStart + 1 Then
                                .SelectionStart = selstart
                                .SelectionLength = i - selstart
                                Exit Sub
                            End If
                    End Select
                Next
                .SelectionStart = selstart
                .SelectionLength = i - selstart
            End If
        End With
    End Sub

    Public Declare Function ShellExecute Lib "Shell32.dll" Alias "ShellExecuteA" _
              (ByVal hwnd As Integer, ByVal lpszOp As String, ByVal lpszFile As String, _
              ByVal lpszParams As String, ByVal lpszDir As String, ByVal FsShowCmd As Integer) As Integer


    
End Module
