''' <summary>
''' Find-and-replace dialog working on form1.rtbcode, either over the whole text or over a scope
''' saved from the editor selection when the dialog is activated. Find moves the editor selection to
''' the next match and wraps around within the text or the scope. Replace calls find first and then
''' replaces the selected match. Replace all either walks the whole text or rebuilds the scope
''' string and writes it back, and adds one undo entry in both cases. Closing the dialog only hides
''' it, so the saved scope and the search text persist.
''' </summary>
Public Class Find
    Public form1 As Form1

    ''' <summary>
    ''' Saved scope: its text, its 0-based start and the position just past its end.
    ''' </summary>
    Dim sSel As String
    Dim iSel As Integer
    Dim iHig As Integer

    Private Sub btfind_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btfind.Click
        find()
        form1.tsCompileinfo.Text = ""

    End Sub
    Public Sub find()
        If tbfind.TextLength = 0 Then Exit Sub
        Dim CMP As CompareMethod
        If cbcase.Checked Then CMP = CompareMethod.Binary Else CMP = CompareMethod.Text

        With form1
            ' With nothing selected there is no scope, so the search covers the whole text.
            If .rtbcode.SelectionLength = 0 Then cbWhere.SelectedItem = "All"


            Dim i As Integer
            Dim j As Integer
            If cbWhere.SelectedItem Is "All" Then


                If .rtbcode.SelectionStart < (form1.rtbcode.TextLength - 2) Then
                    ' InStr is 1-based, so SelectionStart + 2 starts one character past the
                    ' current match. A match selected at index 10 makes the search begin at index
                    ' 11, so the same match is not found again.
                    i = InStr(.rtbcode.SelectionStart + 2, form1.rtbcode.Text, tbfind.Text, CMP)
                    If i Then
                        .rtbcode.SelectionStart = i - 1
                        .rtbcode.SelectionLength = tbfind.TextLength
                        Exit Sub
                    End If
                End If
                ' With no later match the search wraps to the start. If the text holds no match at
                ' all, the selection stays as it was.
                i = InStr(.rtbcode.Text, tbfind.Text, CMP)
                If i Then
                    .rtbcode.SelectionStart = i - 1
                    .rtbcode.SelectionLength = tbfind.TextLength
                    Exit Sub
                End If
            Else
                If .rtbcode.SelectionStart < form1.rtbcode.TextLength - 2 Then
                    ' Offsets here are relative to the saved scope text and become absolute
                    ' positions by adding iSel. With the whole scope selected, the search starts
                    ' at its first character.
                    j = InStr(If(.rtbcode.SelectionStart = iSel AndAlso .rtbcode.SelectionLength = sSel.Length, 1, .rtbcode.SelectionStart + 2 - iSel), sSel, tbfind.Text, CMP)
                    If j Then
                        If j < iHig Then
                            .rtbcode.SelectionStart = j - 1 + iSel
                            .rtbcode.SelectionLength = tbfind.TextLength
                            Exit Sub
                        End If
                    End If
                End If
                ' With no further match in the scope, the whole scope is selected again, so the
                ' next search wraps within it rather than leaving it.
                .rtbcode.SelectionStart = iSel
                .rtbcode.SelectionLength = (sSel.Length)
                Exit Sub

            End If


        End With

    End Sub
    Private Sub btrepall_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btrepall.Click
        If tbfind.TextLength = 0 Then Exit Sub
        Dim iCount As Integer

        stopredraw(form1.rtbcode)

        iCount = replaceall(tbfind.Text, tbrep.Text)
        If iCount = 0 Then
            form1.tsCompileinfo.Text = "Text was not found."
        ElseIf iCount > 1 Then
            form1.tsCompileinfo.Text = iCount.ToString & " occurences replaced."
        Else
            form1.tsCompileinfo.Text = "1 occurence replaced."
        End If

        startredraw(form1.rtbcode)

    End Sub

    Private Function replaceall(ByVal sFind As String, ByVal sReplace As String) As Integer

        With form1
            Dim iCount As Integer
            ' The RTF and caret from before any change are kept, so the whole operation becomes
            ' one undo entry, which is added only if the text changed.
            Dim sRtf As String = .rtbcode.Rtf
            Dim iSelectionStart As Integer = .rtbcode.SelectionStart
            If cbWhere.SelectedItem Is "All" Then
                iCount = replacealleverywhere(sFind, sReplace)
            Else
                iCount = replaceallselection(sFind, sReplace)
            End If
            .rtbcode.SelectionStart = iSelectionStart
            If form1.rtbcode.Rtf <> sRtf Then form1.undoadd(sRtf, iSelectionStart, 0)
            Return iCount
        End With
    End Function
    Private Function replacealleverywhere(ByVal sFind As String, ByVal sReplace As String) As Integer
        Dim CMP As CompareMethod
        Dim iCount As Integer

        With form1
            Dim loc As Integer

            If cbcase.Checked Then CMP = CompareMethod.Binary Else CMP = CompareMethod.Text

            ' loc ends up at the caret after the inserted replacement, and each search starts one
            ' character after it, so a replacement that holds sFind is not searched again. A match
            ' at 5 replaced by 3 characters makes the next search start at 8. The loop ends when
            ' InStr returns 0.
            Do Until loc >= form1.rtbcode.TextLength + 1
                loc = InStr(loc + 1, form1.rtbcode.Text, sFind, CMP)
                If loc Then
                    iCount += 1
                    .rtbcode.SelectionStart = loc - 1
                    .rtbcode.SelectionLength = sFind.Length
                    .analysetext(tbrep.Text)
                    loc = .rtbcode.SelectionStart
                Else
                    Return (iCount)
                End If
            Loop
        End With
        Return iCount
    End Function
    Private Function replaceallselection(ByVal sFind As String, ByVal sReplace As String) As Integer
        Dim CMP As CompareMethod
        With form1
            Try
                ' Runs only while the selection still equals the saved scope text; otherwise
                ' nothing is replaced and 0 is returned.
                If .rtbcode.SelectedText = sSel Then
                    Dim iSel As Integer = .rtbcode.SelectionStart
                    If cbcase.Checked Then CMP = CompareMethod.Binary Else CMP = CompareMethod.Text
                    Dim sb As New System.Text.StringBuilder(sSel)

                    ' Matches are taken from the end backwards, so every edit in sb lies to the
                    ' right of the positions still to be replaced and their offsets stay valid.
                    ' With sSel "aXaXa", find "a" and replace "bb", the matches at 5, 3 and 1 give
                    ' "bbXbbXbb" and a count of 3.
                    Dim loc As Integer = InStrRev(sSel, sFind, sSel.Length, CMP)
                    While loc > 1
                        replaceallselection += 1
                        sb = sb.Remove(loc - 1, sFind.Length).Insert(loc - 1, sReplace)
                        loc = InStrRev(sSel, sFind, loc - 1, CMP)
                    End While
                    ' A match at position 1 is handled outside the loop because InStrRev rejects a
                    ' start of 0.
                    If loc = 1 Then
                        replaceallselection += 1
                        sb = sb.Remove(loc - 1, sFind.Length).Insert(loc - 1, sReplace)
                    End If
                    sSel = sb.ToString
                    ' The rebuilt scope is written back only when it changed, and is then selected
                    ' whole so that it still equals sSel on the next call.
                    If sSel <> .rtbcode.SelectedText Then
                        .analysetext(sSel)
                    End If
                    .rtbcode.SelectionStart = iSel
                    .rtbcode.SelectionLength = (sSel.Length)
                End If

            Catch ex As Exception
                'flush
            End Try
        End With
    End Function

    Private Sub replace()
        Dim StartText As String
        Dim loc As Integer
        With form1
            StartText = form1.rtbcode.Rtf
            ' find moves to the next match first, so each click replaces the match after the
            ' current one. The check below compares without regard to case.
            find()

            If .rtbcode.SelectedText.Equals(tbfind.Text, StringComparison.CurrentCultureIgnoreCase) Then

                loc = .rtbcode.SelectionStart
                Dim iLen As Integer = .rtbcode.TextLength
                .analysetext(tbrep.Text)
                ' In Selection the scope grows or shrinks with the replacement inside it.
                If cbWhere.SelectedItem Is "Selection" Then
                    ' For example, a scope from 10 to 30 with "ab" replaced by "abcd" grows by 2,
                    ' so iHig becomes 32 and sSel is reread as the 22 characters from 10.
                    iHig += .rtbcode.TextLength - iLen
                    sSel = .rtbcode.Text.Substring(iSel, iHig - iSel)
                End If
                .rtbcode.SelectionStart = loc
                .rtbcode.SelectionLength = tbrep.TextLength
                If form1.rtbcode.Rtf <> StartText Then form1.undoadd(StartText, loc, 0)
            End If
        End With
    End Sub

    Sub New(ByVal frm1 As Form1)

        ' This call is required by the designer.
        form1 = frm1
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        Me.Icon = Form1.ICN
    End Sub

    Private Sub Find_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        ' A selection equal to the search text is taken as a found match rather than a new scope,
        ' so searching keeps the saved scope.
        If form1.rtbcode.SelectionLength > 0 Then
            If form1.rtbcode.SelectedText <> tbfind.Text Then
                sSel = form1.rtbcode.SelectedText
                iSel = form1.rtbcode.SelectionStart
                iHig = iSel + form1.rtbcode.SelectionLength
            End If

        End If

        If form1.rtbcode.SelectionLength = 0 Then cbWhere.SelectedItem = "All"

    End Sub

    Private Sub Find_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Only hides the form, so this instance and its saved scope are reused the next time it is
        ' shown.
        e.Cancel = True
        Me.Hide()

    End Sub

    Private Sub tbfind_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles tbfind.KeyPress
        If e.KeyChar = ChrW(Keys.Return) Then
            ' Handled keeps the Enter key from reaching the text box once it has started a search.
            e.Handled = True
            btfind_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub Find_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown, tbrep.KeyDown, tbfind.KeyDown, cbWhere.KeyDown, cbcase.KeyDown, btrepall.KeyDown, btfind.KeyDown
        If e.KeyCode = Keys.F3 Then find()
    End Sub

    Private Sub Find_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        If Me.Visible Then
            If form1.rtbcode.SelectionLength > 0 Then
                If form1.rtbcode.SelectedText <> tbfind.Text Then
                    ' Selection is chosen when the selected text holds a tab or at least two
                    ' spaces. In "ld a, b" the first space is at 3 and the remaining "a, b" has
                    ' another space, so the scope is the selection. "ld a" leaves "a", which gives
                    ' All.
                    If form1.rtbcode.SelectedText.Substring(InStr(form1.rtbcode.SelectedText, " ")).Contains(" ") OrElse form1.rtbcode.SelectedText.Contains(vbTab) Then cbWhere.SelectedItem = "Selection" : Exit Sub
                End If
            End If
            cbWhere.SelectedItem = "All"
        End If
    End Sub

    Private Sub btRep_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btRep.Click
        form1.tsCompileinfo.Text = ""
        replace()
    End Sub
End Class
