''' <summary>
''' Drives the editor's Find dialog through its fields and buttons, and checks where each search
''' lands, what Replace and Replace All leave in the text, the status-bar count, the colouring and
''' undo. Both tests type a three-line program, open the one dialog through the menu item, and then
''' set its fields and click its buttons as a user would.
''' </summary>
Public Class FindTests
    ''' <summary>
    ''' Clicks the Find menu item, which makes the dialog on first use and then shows or activates
    ''' it. It then looks the dialog up among the open forms by its form1 back-reference, and
    ''' returns Nothing if none is open.
    ''' </summary>
    Private Function FindDialog(f As Form1) As Find
        f.FindToolStripMenuItem.PerformClick()
        For Each form As Form In Application.OpenForms
            If TypeOf form Is Find AndAlso CType(form, Find).form1 Is f Then Return CType(form, Find)
        Next
        Return Nothing
    End Function

    <Fact>
    Public Sub FindStepsAndWrapsAndReplaceAllIsColouredAndUndoneInOneStep()
        Dim f = NewEditor()
        Type(f, "ld a,1" & vbCr & "ld b,2" & vbCr & "ld c,3")
        f.rtbcode.Select(0, 0)
        Dim dialog As Find = FindDialog(f)
        dialog.tbfind.Text = "ld"
        Dim found As New List(Of Integer)
        For i As Integer = 1 To 4
            dialog.btfind.PerformClick()
            found.Add(f.rtbcode.SelectionStart)
            Assert.Equal("ld", f.rtbcode.SelectedText)
        Next
        ' 'ld' starts at 0, 7 and 14; from the caret at 0 the first click lands on 7, then 14,
        ' then wraps round to 0 and on to 7.
        Assert.Equal({7, 14, 0, 7}, found)
        ' F3 in the editor finds the next one too.
        Press(f, Keys.F3)
        Assert.Equal(14, f.rtbcode.SelectionStart)
        f.rtbcode.Select(0, 0)
        dialog.tbrep.Text = "LD"
        dialog.btrepall.PerformClick()
        Assert.Equal("3 occurences replaced.", f.tsCompileinfo.Text)
        Assert.Equal("LD a,1" & vbLf & "LD b,2" & vbLf & "LD c,3", f.rtbcode.Text)
        Assert.Equal(Colour(f, "instr"), ColorAt(f, 15))
        ' All three replacements come back with a single undo.
        f.UndoToolStripMenuItem.PerformClick()
        Assert.Equal("ld a,1" & vbLf & "ld b,2" & vbLf & "ld c,3", f.rtbcode.Text)
        ' A replacement that holds the found text is not searched again.
        dialog.tbfind.Text = "c"
        dialog.tbrep.Text = "bc"
        dialog.btrepall.PerformClick()
        Assert.Equal("ld a,1" & vbLf & "ld b,2" & vbLf & "ld bc,3", f.rtbcode.Text)
        Assert.Equal("1 occurence replaced.", f.tsCompileinfo.Text)
        ' The one dialog is hidden, not closed, and shown again.
        dialog.Close()
        Assert.False(dialog.IsDisposed)
        Assert.Same(dialog, FindDialog(f))
    End Sub

    <Fact>
    Public Sub ReplaceAllInASelectionChangesOnlyThatPart()
        Dim f = NewEditor()
        Type(f, "ld a,1" & vbCr & "ld b,2" & vbCr & "ld c,3")
        ' Offsets 7 to 19 cover the second and third lines, 'ld b,2' and 'ld c,3': 13 characters
        ' with the line break.
        f.rtbcode.Select(7, 13)
        Dim dialog As Find = FindDialog(f)
        Assert.Equal("Selection", dialog.cbWhere.SelectedItem)
        ' The window manager activates the shown dialog, which takes the selection as its scope.
        GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(dialog, {EventArgs.Empty})
        dialog.tbfind.Text = "ld"
        dialog.tbrep.Text = "xor"
        ' Replace starts at the scope's first match and follows the scope as it grows.
        dialog.btRep.PerformClick()
        Assert.Equal("ld a,1" & vbLf & "xor b,2" & vbLf & "ld c,3", f.rtbcode.Text)
        dialog.btRep.PerformClick()
        Assert.Equal("ld a,1" & vbLf & "xor b,2" & vbLf & "xor c,3", f.rtbcode.Text)
        dialog.btfind.PerformClick()
        ' The scope grew by one character for each 'ld' turned to 'xor', so Find now selects its
        ' 15 characters.
        Assert.Equal("xor b,2" & vbLf & "xor c,3", f.rtbcode.SelectedText)
        dialog.tbfind.Text = "xor"
        dialog.tbrep.Text = "ld"
        dialog.btrepall.PerformClick()
        Assert.Equal("ld a,1" & vbLf & "ld b,2" & vbLf & "ld c,3", f.rtbcode.Text)
        Assert.Equal("2 occurences replaced.", f.tsCompileinfo.Text)
        ' An empty Find field does nothing.
        dialog.tbfind.Text = ""
        f.rtbcode.Select(0, 0)
        dialog.btfind.PerformClick()
        Assert.Equal(0, f.rtbcode.SelectionLength)
        dialog.cbWhere.SelectedItem = "All"
        dialog.btrepall.PerformClick()
        Assert.Equal("ld a,1" & vbLf & "ld b,2" & vbLf & "ld c,3", f.rtbcode.Text)
    End Sub
End Class
