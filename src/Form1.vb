Imports System.Text.RegularExpressions

Public Class Form1
    ''' <summary>
    ''' The window's icon, which the dialogs take as theirs.
    ''' </summary>
    Public Shared ICN As Icon

    ''' <summary>
    ''' The plain text as it stands after an edit; getlinetoedit sets it and addctrltocol searches it.
    ''' </summary>
    Public txt As String = ""

    ''' <summary>
    ''' The lines that define a manifest constant.
    ''' </summary>
    Public deflines As New List(Of String)

    Public opt As New Options

    ''' <summary>
    ''' The instructions, TASM directives and manifest constants: one Collection for each character
    ''' code, holding the words whose upper-cased first character has that code, keyed by name.
    ''' </summary>
    Private ctrls As New ArrayList
    Private undolist As New Stack(Of undoelement)
    Private lastundo As undotypes = undotypes.others
    Private finddialog As Find
    Private filename As String = ""
    Private modified As Boolean

    ''' <summary>
    ''' "NAME .equ value" or "#define NAME ...": the name is the group "name".
    ''' </summary>
    Private Const defpattern As String = "^(?:#define\s+(?<name>[^\s;]+)|(?<name>[^\s:;]+):?\s+\.equ\s+[^\s;])"
    Private Const filter As String = "Z80 assembly (*.z80;*.asm)|*.z80;*.asm|All files (*.*)|*.*"

    Public Sub New()
        InitializeComponent()
        ICN = Me.Icon
        Module1.form = Me
        rtfinsert.form = Me
        For i As Integer = 0 To 255
            ctrls.Add(New Collection)
        Next
        For Each word As String In My.Resources.instructions.Split(" "c)
            addtocol(ctrls, New ctrl(word, word, types.instructionID))
        Next
        For Each word As String In My.Resources.tasmctrls.Split(" "c)
            addtocol(ctrls, New ctrl(word, word, types.tasmctrlID))
        Next
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not opt.ReadMe() OrElse String.IsNullOrEmpty(opt.Workpath) Then
            showpreferences()
        End If
        applyoptions()
        Dim args As ObjectModel.ReadOnlyCollection(Of String) = My.Application.CommandLineArgs
        If args.Count > 0 AndAlso IO.File.Exists(args(0)) Then
            openfile(args(0))
        Else
            newdocument()
        End If
    End Sub

    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If checksave() Then
            opt.WriteMe()
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub applyoptions()
        rtbcode.colors = opt.colors
        rtbcode.Font = opt.font
    End Sub

    ''' <summary>
    ''' Puts text at the caret in place of the selection ("back" and "del" remove a character)
    ''' through getlinetoedit, and shows the lines that it rebuilt coloured.
    ''' </summary>
    Public Sub analysetext(ByVal text As String)
        stopredraw(rtbcode)
        saveScroll(rtbcode)
        Dim selstart As Integer = rtbcode.SelectionStart
        Dim line As rtfandline = getlinetoedit(rtbcode, selstart, text)
        line.textline = colourlines(line.textline)
        rtbcode.Rtf = line.completestr
        rtbcode.SelectionStart = selstart
        restoreScroll(rtbcode)
        startredraw(rtbcode)
        modified = True
    End Sub

    ''' <summary>
    ''' Shows text as it is, every line coloured, and knows its manifest constants.
    ''' </summary>
    Private Sub loadtext(ByVal text As String)
        txt = text.Replace(vbCrLf, vbLf)
        Dim f As Font = opt.font
        stopredraw(rtbcode)
        rtbcode.Rtf = "{\rtf1\ansi\deff0{\fonttbl{\f0\fnil " & f.Name & ";}}" & rtbcode.colortable &
            "\pard\f0" & If(f.Bold, "\b", "") & If(f.Italic, "\i", "") & If(f.Underline, "\ul", "") &
            "\fs" & CInt(f.Size * 2) & " " & colourlines(txt.Replace("\", "\\"), True) & "\par" & vbLf & "}"
        startredraw(rtbcode)
    End Sub

    ''' <summary>
    ''' Makes the RTF of lines whose backslashes are already doubled: instructions, directives and
    ''' manifest constants in their colours, a comment from ';' to the end of its line. The
    ''' constants that the lines define are learnt first (after all others are forgotten when
    ''' whole is set).
    ''' </summary>
    Private Function colourlines(ByVal text As String, Optional ByVal whole As Boolean = False) As String
        Dim lines() As String = Regex.Split(text, "\r\n|\r|\n")
        defscan(lines, whole)
        Dim rtf As New System.Text.StringBuilder
        For i As Integer = 0 To lines.Length - 1
            If i > 0 Then rtf.Append("\par" & vbLf)
            rtf.Append("\cf0 ")
            Dim code As String = lines(i)
            Dim comment As String = ""
            If code.Contains(";") Then
                comment = code.Substring(code.IndexOf(";"c))
                code = code.Substring(0, code.IndexOf(";"c))
            End If
            ' splitinwords splits at each separator character, so one follows each word.
            Dim pos As Integer = 0
            For Each word As String In splitinwords(code)
                rtf.Append(colourword(word))
                pos += word.Length
                If pos < code.Length Then rtf.Append(rtfescape(code(pos)))
                pos += 1
            Next
            If comment.Length > 0 Then
                rtf.Append(getstarttotype(types.commentID, opt.colors) & rtfescape(comment) &
                           getendtotype(types.commentID, opt.colors))
            End If
        Next
        Return rtf.ToString
    End Function

    Private Function colourword(ByVal word As String) As String
        If word.Length = 0 Then Return word
        Dim code As Integer = Asc(word.ToUpper.Chars(0))
        If code >= 0 AndAlso code < ctrls.Count AndAlso CType(ctrls(code), Collection).Contains(word) Then
            Dim id As types = CType(CType(ctrls(code), Collection)(word), ctrl).type
            Return getstarttotype(id, opt.colors) & word & getendtotype(id, opt.colors)
        End If
        Return word
    End Function

    Private Function rtfescape(ByVal text As String) As String
        Return text.Replace("{", "\{").Replace("}", "\}")
    End Function

    ''' <summary>
    ''' Learns the manifest constants that lines define; whole first forgets all that are known.
    ''' </summary>
    Private Sub defscan(ByVal lines() As String, ByVal whole As Boolean)
        If whole Then
            For Each line As String In deflines.ToArray
                defremover(line)
            Next
        End If
        For Each line As String In lines
            line = line.Replace("\\", "\")
            Dim m As Match = Regex.Match(line, defpattern, RegexOptions.IgnoreCase)
            If m.Success Then
                Dim def As String = line.Split(";"c)(0)
                Dim constant As New ctrl(m.Groups("name").Value, def, types.manconstID, def)
                If addtocol(ctrls, constant) AndAlso Not deflines.Contains(line) Then deflines.Add(line)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Forgets the manifest constant that line defined.
    ''' </summary>
    Public Sub defremover(ByVal line As String)
        deflines.Remove(line)
        Dim m As Match = Regex.Match(line, defpattern, RegexOptions.IgnoreCase)
        If m.Success Then
            removefromcol(ctrls, New ctrl(m.Groups("name").Value, "", types.manconstID))
        End If
    End Sub

    Public Sub doubledeclaration(ByVal name As String)
        tsCompileinfo.Text = "Double declaration of " & name & "."
    End Sub

    ''' <summary>
    ''' Records the RTF and selection from before a change.
    ''' </summary>
    Public Sub undoadd(ByVal rtf As String, ByVal selectionstart As Integer, ByVal selectionlength As Integer,
                       Optional ByVal type As undotypes = undotypes.others)
        lastundo = type
        undolist.Push(New undoelement(rtf, type, selectionstart, selectionlength))
    End Sub

    Private Sub undo()
        If undolist.Count = 0 Then Exit Sub
        Dim undostep As undoelement = undolist.Pop
        lastundo = undotypes.others
        stopredraw(rtbcode)
        rtbcode.Rtf = undostep.rtf
        rtbcode.Select(undostep.selectionstart, undostep.selectionlength)
        startredraw(rtbcode)
        txt = rtbcode.Text
        defscan(txt.Split(vbLf), True)
        modified = True
    End Sub

    ''' <summary>
    ''' Makes an edit from the keyboard undoable, then does it. A run of edits of the same kind
    ''' other than undotypes.others (typed letters, Backspace, Delete) is one undo step.
    ''' </summary>
    Private Sub edit(ByVal type As undotypes, ByVal text As String)
        If type = undotypes.others OrElse type <> lastundo Then
            undoadd(rtbcode.Rtf, rtbcode.SelectionStart, rtbcode.SelectionLength, type)
        End If
        analysetext(text)
    End Sub

    Private Sub rtbcode_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles rtbcode.KeyDown
        Select Case e.KeyCode
            Case Keys.Back, Keys.Delete
                Dim back As Boolean = e.KeyCode = Keys.Back
                If e.Control Then
                    If back Then wordmatchback(rtbcode) Else wordmatchforward(rtbcode)
                End If
                edit(If(back, undotypes.back, undotypes.del), If(back, "back", "del"))
            Case Keys.V
                If Not e.Control Then Exit Sub
                edit(undotypes.others, Clipboard.GetText.Replace(vbCrLf, vbLf))
            Case Keys.X
                If Not e.Control Then Exit Sub
                If rtbcode.SelectionLength > 0 Then
                    Clipboard.SetText(rtbcode.SelectedText)
                    edit(undotypes.others, "")
                End If
            Case Keys.F3
                If finddialog IsNot Nothing Then finddialog.find()
            Case Else
                Exit Sub
        End Select
        e.Handled = True
        e.SuppressKeyPress = True
    End Sub

    Private Sub rtbcode_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles rtbcode.KeyPress
        Dim c As Char = e.KeyChar
        If c = vbLf Then c = CChar(vbCr)
        If c < " "c AndAlso c <> vbCr AndAlso c <> vbTab Then Exit Sub
        e.Handled = True
        edit(If(Char.IsLetterOrDigit(c), undotypes.letters, undotypes.others), c)
    End Sub

    Private Sub UndoToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles UndoToolStripMenuItem.Click
        undo()
    End Sub

    Private Sub FindToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles FindToolStripMenuItem.Click
        If finddialog Is Nothing Then finddialog = New Find(Me)
        If finddialog.Visible Then finddialog.Activate() Else finddialog.Show()
    End Sub

    Private Sub CustomizeToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CustomizeToolStripMenuItem.Click
        Using dialog As New Customizedialog1(opt)
            If dialog.ShowDialog(Me) = DialogResult.OK Then
                opt = dialog.Options
                applyoptions()
                Dim selstart As Integer = rtbcode.SelectionStart
                loadtext(rtbcode.Text)
                rtbcode.SelectionStart = selstart
                opt.WriteMe()
            End If
        End Using
    End Sub

    Private Sub PreferencesToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PreferencesToolStripMenuItem.Click
        showpreferences()
    End Sub

    Private Sub showpreferences()
        Using dialog As New Preferences(opt, Me)
            dialog.ShowDialog()
            opt = dialog.Options
        End Using
    End Sub

    Private Sub NewToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles NewToolStripMenuItem.Click
        If checksave() Then newdocument()
    End Sub

    Private Sub OpenToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles OpenToolStripMenuItem.Click
        If Not checksave() Then Exit Sub
        Using dialog As New OpenFileDialog
            dialog.Filter = filter
            If dialog.ShowDialog(Me) = DialogResult.OK Then openfile(dialog.FileName)
        End Using
    End Sub

    Private Sub SaveToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveToolStripMenuItem.Click
        save(False)
    End Sub

    Private Sub SaveAsToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles SaveAsToolStripMenuItem.Click
        save(True)
    End Sub

    Private Sub ExitToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ExitToolStripMenuItem.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Starts from new.z80 beside the .exe as Preferences writes it (the text, ';', the caret
    ''' position), or from an empty text.
    ''' </summary>
    Private Sub newdocument()
        Dim text As String = ""
        Dim caret As Integer = 0
        Dim new_z80 As String = IO.Path.Combine(Application.StartupPath, "new.z80")
        If IO.File.Exists(new_z80) Then
            text = IO.File.ReadAllText(new_z80)
            If text.Contains(";") Then
                Integer.TryParse(text.Substring(text.LastIndexOf(";"c) + 1), caret)
                text = text.Substring(0, text.LastIndexOf(";"c))
            End If
        End If
        loadtext(text)
        rtbcode.SelectionStart = caret
        undolist.Clear()
        loaded("")
    End Sub

    Private Sub openfile(ByVal path As String)
        loadtext(IO.File.ReadAllText(path))
        rtbcode.SelectionStart = 0
        undolist.Clear()
        loaded(path)
    End Sub

    Private Sub loaded(ByVal path As String)
        filename = path
        modified = False
        Me.Text = "ASM Editor - " & If(path = "", "Untitled", IO.Path.GetFileName(path))
    End Sub

    ''' <summary>
    ''' Writes the text to its file, asking for the name when ask is set or the document has none.
    ''' Returns False when the user cancels.
    ''' </summary>
    Private Function save(ByVal ask As Boolean) As Boolean
        If ask OrElse filename = "" Then
            Using dialog As New SaveFileDialog
                dialog.Filter = filter
                If dialog.ShowDialog(Me) <> DialogResult.OK Then Return False
                filename = dialog.FileName
            End Using
        End If
        IO.File.WriteAllText(filename, rtbcode.Text)
        loaded(filename)
        Return True
    End Function

    ''' <summary>
    ''' Offers to save unsaved changes; False when the user cancels.
    ''' </summary>
    Private Function checksave() As Boolean
        If Not modified Then Return True
        Select Case MsgBox("Save the changes to the document?", MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question)
            Case MsgBoxResult.Yes
                Return save(False)
            Case MsgBoxResult.No
                Return True
        End Select
        Return False
    End Function

    ''' <summary>
    ''' Saves the document and assembles it with tasm.exe from the work folder (Z80, binary beside
    ''' the source); the status bar shows success or the lines that tasm reports in error.
    ''' </summary>
    Private Sub CompileToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles CompileToolStripMenuItem.Click
        If String.IsNullOrEmpty(opt.Workpath) Then showpreferences()
        If String.IsNullOrEmpty(opt.Workpath) OrElse Not save(False) Then Exit Sub
        Dim binary As String = IO.Path.ChangeExtension(filename, ".bin")
        Dim tasm As New Process
        tasm.StartInfo.FileName = IO.Path.Combine(opt.Workpath, "tasm.exe")
        tasm.StartInfo.Arguments = "-80 -b """ & filename & """ """ & binary & """"
        tasm.StartInfo.WorkingDirectory = opt.Workpath
        tasm.StartInfo.UseShellExecute = False
        tasm.StartInfo.RedirectStandardOutput = True
        tasm.StartInfo.CreateNoWindow = True
        tasm.Start()
        Dim output As String = tasm.StandardOutput.ReadToEnd
        tasm.WaitForExit()
        If tasm.ExitCode = 0 Then
            tsCompileinfo.Text = "Compiled successfully: " & IO.Path.GetFileName(binary)
        Else
            Dim errors As New List(Of String)
            For Each m As Match In Regex.Matches(output, "^.* line \d+.*$", RegexOptions.Multiline)
                errors.Add(m.Value.Trim)
            Next
            tsCompileinfo.Text = "Compile failed: " & String.Join(" | ", errors)
        End If
    End Sub

    Private Sub PrintToolStripMenuItem_Click(ByVal sender As Object, ByVal e As EventArgs) Handles PrintToolStripMenuItem.Click
        Using document As New printdocumentrtb(rtbcode), dialog As New PrintDialog
            dialog.Document = document
            If dialog.ShowDialog(Me) = DialogResult.OK Then document.Print()
        End Using
    End Sub
End Class
