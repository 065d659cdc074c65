Imports System.Drawing.Printing
Imports Microsoft.Win32

''' <summary>
''' Helpers that let a test answer a modal dialog or message box it is about to open, and make
''' scratch folders. Each answer must be registered before the call that shows the dialog, since
''' that call only returns once the dialog closes.
''' </summary>
Friend Module Dialogs
    ''' <summary>
    ''' Runs action once on the first visible open form that match accepts, from a timer that
    ''' ticks inside the modal loop of the dialog that the test opens next.
    ''' </summary>
    Sub WhenShown(match As Func(Of Form, Boolean), action As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread through the message loop. It therefore
        ' keeps ticking inside a dialog's modal loop and can act on the dialog every 50 ms until a
        ' match appears.
        Dim timer As New Timer With {.Interval = 50}
        AddHandler timer.Tick,
            Sub()
                Dim found As Form = Nothing
                For Each form As Form In Application.OpenForms
                    If form.Visible AndAlso match(form) Then found = form
                Next
                If found Is Nothing Then Exit Sub
                ' Stopped before action runs, so an action that itself opens a modal loop, such as
                ' clicking OK, is not entered again by later ticks.
                timer.Stop()
                action(found)
            End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' Answers the next message box with result, and records its text in seen.
    ''' </summary>
    Sub AnswerMessage(result As DialogResult, seen As List(Of String))
        WhenShown(Function(form) form.GetType().Name = "MessageBoxForm",
                  Sub(form)
                      seen.Add(form.Text)
                      form.DialogResult = result
                  End Sub)
    End Sub

    ''' <summary>
    ''' Types path into the next file dialog and accepts it.
    ''' </summary>
    Sub AnswerFileDialog(path As String)
        WhenShown(Function(form) form.GetType().Name = "DialogForm",
                  Sub(form)
                      Dim accept As Button = Nothing
                      For Each c As Control In form.Controls
                          If TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle = ComboBoxStyle.DropDown Then c.Text = path
                          If TypeOf c Is Button AndAlso (c.Text = "Open" OrElse c.Text = "Save") Then accept = CType(c, Button)
                      Next
                      accept.PerformClick()
                  End Sub)
    End Sub

    Function TempFolder(Optional withTasm As Boolean = False) As String
        ' A fresh GUID in its 32-digit form gives each call its own folder, so tests never share
        ' files.
        Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "asmeditor-" & Guid.NewGuid.ToString("N"))
        IO.Directory.CreateDirectory(folder)
        If withTasm Then IO.File.WriteAllText(IO.Path.Combine(folder, "tasm.exe"), "")
        Return folder
    End Function
End Module

Public Class WindowTests
    ''' <summary>
    ''' Both files sit beside the executable, where the editor looks for them, so each test that
    ''' writes one deletes it in Finally.
    ''' </summary>
    Private ReadOnly config As String = IO.Path.Combine(Application.StartupPath, "asm.config")
    Private ReadOnly newdoc As String = IO.Path.Combine(Application.StartupPath, "new.z80")

    <Fact>
    Public Sub StartReadsAsmConfigAndExitWritesIt()
        Dim work As String = TempFolder(True)
        IO.File.WriteAllText(config, "<?xml version=""1.0""?><Root><Configs Workpath=""" & work & """ />" &
            "<Colors man=""0:128:0"" tasm=""128:0:0"" instr=""0:0:255"" comm=""0:128:128"" font=""DejaVu Sans,12,1,0,0"" /></Root>")
        Try
            Dim f As New Form1
            ' Showing the form raises Load, which reads the config written above; its work path is
            ' set, so no Preferences dialog opens.
            f.Show()
            Assert.Equal(work, f.opt.Workpath)
            Assert.Equal(12.0F, f.rtbcode.Font.Size)
            Type(f, "nop ; x")
            ' In 'nop ; x' index 5 is the space after ';'. It lies inside the comment, so it takes
            ' the comm colour 0:128:128 from the file.
            Assert.Equal(Color.FromArgb(0, 128, 128), ColorAt(f, 5))
            CType(f.opt.colors("instr"), colr).setrgb("1:2:3")
            Dim seen As New List(Of String)
            ' Typing marked the document modified, so Close asks to save. No lets it close, and
            ' FormClosing then writes the options, including the instr colour changed in memory
            ' above.
            AnswerMessage(DialogResult.No, seen)
            f.Close()
            Assert.Single(seen)
            Assert.True(f.IsDisposed)
            Assert.Contains("instr=""1:2:3""", IO.File.ReadAllText(config))
        Finally
            IO.File.Delete(config)
        End Try
    End Sub

    <Fact>
    Public Sub CustomizeRecoloursTheTextAndKeepsTheColours()
        Dim f = NewEditor()
        Type(f, ".org 100h ; start")
        ' Registered before the menu click, since ShowDialog blocks until this action presses OK.
        WhenShown(Function(form) TypeOf form Is Customizedialog1,
                  Sub(form)
                      Dim d As Customizedialog1 = CType(form, Customizedialog1)
                      d.tbcomm.Text = "0:128:128"
                      ' 'abc' is no colour: the field stays black and, below, the directive at
                      ' index 1 keeps 128:0:0.
                      d.tbtasm.Text = "abc"
                      Assert.Equal(Color.Black.ToArgb, d.tbtasm.ForeColor.ToArgb)
                      d.tbFont.Text = "DejaVu Sans,14,1,0,0"
                      d.OK_Button.PerformClick()
                  End Sub)
        Try
            f.CustomizeToolStripMenuItem.PerformClick()
            ' In '.org 100h ; start' index 12 is the 's' of the comment and index 1 is the 'o' of
            ' .org. The text itself is unchanged after recolouring.
            Assert.Equal(Color.FromArgb(0, 128, 128), ColorAt(f, 12))
            Assert.Equal(Color.FromArgb(128, 0, 0), ColorAt(f, 1))
            Assert.Equal(14.0F, f.rtbcode.Font.Size)
            Assert.Equal(".org 100h ; start", f.rtbcode.Text)
            Assert.Contains("comm=""0:128:128""", IO.File.ReadAllText(config))
        Finally
            IO.File.Delete(config)
        End Try
    End Sub

    <Fact>
    Public Sub PreferencesRefusesAFolderWithoutTasmTogglesTheAssociationAndWritesNewDocument()
        Dim f = NewEditor()
        Dim work As String = TempFolder(True)
        ' Set directly because NewEditor skips Load. The caret after 'nop' is at 3, which new.z80
        ' records as 'nop;3'.
        f.opt.Workpath = work
        Type(f, "nop")
        Dim seen As New List(Of String)
        Dim captions As New List(Of String)
        Dim associated As New List(Of Boolean)
        Dim commands As New List(Of Object)
        WhenShown(Function(form) TypeOf form Is Preferences,
                  Sub(form)
                      Dim d As Preferences = CType(form, Preferences)
                      For i As Integer = 1 To 2
                          ' Each click toggles the association. The state counts as present only
                          ' when both the .z80 key and the open command exist, so two clicks leave
                          ' the registry as it began.
                          d.btAss.PerformClick()
                          captions.Add(d.btAss.Text)
                          associated.Add(Registry.ClassesRoot.OpenSubKey(".z80") IsNot Nothing AndAlso
                                         Registry.ClassesRoot.OpenSubKey("ASM Editor Z80\shell\open\command") IsNot Nothing)
                          If associated(i - 1) Then commands.Add(Registry.ClassesRoot.OpenSubKey("ASM Editor Z80\shell\open\command").GetValue(""))
                      Next
                      d.tbWorkpath.Text = TempFolder()
                      d.btNew.PerformClick()
                      ' This nested registration ticks inside whatever modal loop follows. The one
                      ' message box shown between here and the dialog's close is answered OK, seen
                      ' must end with exactly that entry, and the work path must stay as it was.
                      AnswerMessage(DialogResult.OK, seen)
                      d.OK_Button.PerformClick()
                  End Sub)
        Try
            f.PreferencesToolStripMenuItem.PerformClick()
            Assert.Equal(work, f.opt.Workpath)
            Assert.Single(seen)
            Assert.Equal("nop;3", IO.File.ReadAllText(newdoc))
            Assert.NotEqual(associated(0), associated(1))
            ' The shell hands the opened file on as one quoted argument.
            Assert.Equal("""" & Application.ExecutablePath & """ ""%1""", Assert.Single(commands))
            For i As Integer = 0 To 1
                Assert.Equal(If(associated(i), "Remove Association with .Z80 and .asm Files", "Associate with .Z80 and .asm Files"), captions(i))
            Next
        Finally
            IO.File.Delete(newdoc)
        End Try
    End Sub

    <Fact>
    Public Sub FilesOpenColouredSaveExactlyAndAskBeforeDroppingChanges()
        Dim folder As String = TempFolder()
        Dim path As String = IO.Path.Combine(folder, "hand.z80")
        IO.File.WriteAllText(path, "FOO .equ 3" & vbCrLf & "  ld a,FOO ; load" & vbCrLf)
        Dim f = NewEditor()
        AnswerFileDialog(path)
        f.OpenToolStripMenuItem.PerformClick()
        Assert.Equal("FOO .equ 3" & vbLf & "  ld a,FOO ; load" & vbLf, f.rtbcode.Text)
        Assert.Equal("ASM Editor - hand.z80", f.Text)
        Assert.Equal(Colour(f, "man"), ColorAt(f, 0))
        Assert.Equal(Colour(f, "instr"), ColorAt(f, 13))
        ' 'FOO .equ 3' plus its line break is 11 characters, so the second line's 'ld' starts at
        ' 13 (after two spaces), FOO at 18 and ';' at 22.
        Assert.Equal(Colour(f, "man"), ColorAt(f, 18))
        Assert.Equal(Colour(f, "comm"), ColorAt(f, 22))
        f.rtbcode.Select(0, 0)
        Type(f, "x")
        f.SaveToolStripMenuItem.PerformClick()
        ' Save writes the editor's text, so the file now has LF line ends and the typed 'x' at its
        ' start.
        Assert.Equal(f.rtbcode.Text, IO.File.ReadAllText(path))
        ' New with unsaved changes asks first; Cancel keeps the document.
        Type(f, "y")
        Dim seen As New List(Of String)
        AnswerMessage(DialogResult.Cancel, seen)
        f.NewToolStripMenuItem.PerformClick()
        Assert.Single(seen)
        Assert.StartsWith("xyFOO", f.rtbcode.Text)
        ' New starts from new.z80, the caret where it says.
        IO.File.WriteAllText(newdoc, "ld b,1" & vbLf & "ret;4")
        Try
            AnswerMessage(DialogResult.No, seen)
            f.NewToolStripMenuItem.PerformClick()
            Assert.Equal("ld b,1" & vbLf & "ret", f.rtbcode.Text)
            Assert.Equal(4, f.rtbcode.SelectionStart)
            Assert.Equal(Colour(f, "instr"), ColorAt(f, 8))
            Assert.Equal("ASM Editor - Untitled", f.Text)
        Finally
            IO.File.Delete(newdoc)
        End Try
    End Sub

    <Fact>
    Public Sub CompileRunsTasmAndReportsInTheStatusBar()
        Dim f = NewEditor()
        f.opt.Workpath = IO.Path.Combine(IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location), "tasm")
        Type(f, ".org 100h" & vbCr & "FOO .equ 3" & vbCr & "ld a,FOO" & vbCr & "ret" & vbCr & ".end")
        Dim source As String = IO.Path.Combine(TempFolder(), "prog.z80")
        ' The document has no file name yet, so Compile's save asks for one, and this answer names
        ' it prog.z80; the binary is prog.bin beside it.
        AnswerFileDialog(source)
        f.CompileToolStripMenuItem.PerformClick()
        Assert.Equal("Compiled successfully: prog.bin", f.tsCompileinfo.Text)
        Assert.Equal(New Byte() {&H3E, 3, &HC9}, IO.File.ReadAllBytes(IO.Path.ChangeExtension(source, ".bin")))
        f.rtbcode.Select(f.rtbcode.Text.IndexOf("ret"), 0)
        Type(f, "ld q,1" & vbCr)
        f.CompileToolStripMenuItem.PerformClick()
        Assert.Matches("^Compile failed: .*prog\.z80 line 0004: ", f.tsCompileinfo.Text)
    End Sub

    ''' <summary>
    ''' Subclassing exposes the protected OnPrintPage so a page can be drawn onto any Graphics. The
    ''' margins run from 50,50 to 550,750 on a 600 by 800 page, with no page settings.
    ''' </summary>
    Private Class PagePrinter
        Inherits printdocumentrtb
        Sub New(rtb As RichTextBox)
            MyBase.New(rtb)
        End Sub
        Sub PrintPageOn(g As Graphics)
            OnPrintPage(New PrintPageEventArgs(g, New Rectangle(50, 50, 500, 700), New Rectangle(0, 0, 600, 800), Nothing))
        End Sub
    End Class

    ''' <summary>
    ''' For each pixel column, left to right, adds x once if any pixel in rows top to bottom-1 has
    ''' red below 128, which marks dark ink on the white page.
    ''' </summary>
    Private Function InkColumns(page As Bitmap, top As Integer, bottom As Integer) As List(Of Integer)
        InkColumns = New List(Of Integer)
        For x As Integer = 0 To page.Width - 1
            For y As Integer = top To bottom - 1
                If page.GetPixel(x, y).R < 128 Then
                    InkColumns.Add(x)
                    Exit For
                End If
            Next
        Next
    End Function

    <Fact>
    Public Sub PrintDrawsEachLineInOrderAndLeavesTheEditorAsItWas()
        Dim f = NewEditor()
        Type(f, "ld a,FOO" & vbCr & "nop")
        f.rtbcode.Select(2, 3)
        Dim page As New Bitmap(600, 800)
        Using g As Graphics = Graphics.FromImage(page)
            g.Clear(Color.White)
            Call New PagePrinter(f.rtbcode).PrintPageOn(g)
        End Using
        ' The ink of each line spans its characters from the left margin, the second line below
        ' the first and shorter.
        Dim height As Integer = CInt(f.rtbcode.Font.GetHeight(Graphics.FromImage(page)))
        Dim firstLine As List(Of Integer) = InkColumns(page, 0, 50 + height)
        Dim secondLine As List(Of Integer) = InkColumns(page, 50 + height, 800)
        Assert.True(firstLine.Count > 30 AndAlso firstLine.Min >= 50, "first line: " & firstLine.Count)
        Assert.True(secondLine.Count > 15 AndAlso secondLine.Min >= 50 AndAlso secondLine.Max < firstLine.Max,
                    "second line: " & secondLine.Count)
        Assert.Equal(2, f.rtbcode.SelectionStart)
        Assert.Equal(3, f.rtbcode.SelectionLength)
        Assert.Equal(f.opt.font.Size, f.rtbcode.Font.Size)
    End Sub
End Class
