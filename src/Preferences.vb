''' <summary>
''' Edits the Options object passed in and writes the work path back to it. The constructor fills
''' the work-path box from that object. When no path is set and tasm\tasm.exe sits beside the
''' program, it fills in that folder instead and flags the dialog to close itself on load. OK copies
''' the box into the options; if the new-document button was pressed, it also writes the main form's
''' editor text to new.z80 beside the program. The association button works through a pair of
''' properties: one changes the system state, the other updates the caption.
''' </summary>
Public Class Preferences
    Private _opt As Options
    Public ReadOnly Property Options() As Options
        Get
            Return _opt
        End Get
    End Property

    Private _form1 As Form1

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Try

            ' Errors from the Workpath setter are ignored, so OK still closes the dialog.
            _opt.Workpath = tbWorkpath.Text

        Catch ex As Exception

        End Try

        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()

        ' Only btNew sets this flag, so the automatic close from Preferences_Load never writes the
        ' file.
        If _bNewdoc Then

            Dim new_z80 As String = IO.Path.Combine(Application.StartupPath, "new.z80")

            Try

                If IO.File.Exists(new_z80) Then
                    IO.File.Delete(new_z80)

                End If

                ' The file holds the editor text, a semicolon and the caret index: the text "ld
                ' a,1" with the caret at 6 gives "ld a,1;6".
                IO.File.WriteAllText(new_z80, _form1.rtbcode.Text & ";" & _form1.rtbcode.SelectionStart.ToString())

            Catch fnf As Exception
                MsgBox("Error Writing File")

            End Try

        End If

    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Public Sub New(ByVal oPT As Options, ByRef frm1 As Form1)
        Me.Icon = Form1.ICN

        _opt = oPT

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not _opt Is Nothing Then
            If _opt.Workpath <> Nothing Then
                tbWorkpath.Text = _opt.Workpath
            Else

                Try
                    Dim straddr As String = Application.StartupPath & "\tasm\tasm.exe"

                    If IO.File.Exists(straddr) Then
                        _opt.Workpath = Application.StartupPath & "\tasm"
                        tbWorkpath.Text = _opt.Workpath
                        ' Makes Preferences_Load press OK at once, so the dialog closes itself
                        ' after finding tasm.
                        _bClose = True
                    End If

                Catch err As Exception

                End Try

            End If
        Else
            ' Without options, a fresh Options object backs the dialog and the path box stays
            ' empty.
            _opt = New Options
        End If

        _form1 = frm1
        _bNewdoc = False
        ' Goes through __bAss, not _bAss, so reading the current state only sets the caption and
        ' never calls setstate.
        __bAss = Filetype_Association.getstate()

    End Sub

    Private _bNewdoc As Boolean
    Private _bClose As Boolean

    Private Property _bAss As Boolean
        Get
            Return __bAss
        End Get
        Set(ByVal value As Boolean)

            If __bAss <> value Then

                ' The new value is kept only when setstate returns True, so a failed change leaves
                ' the flag and the caption as they were.
                If Filetype_Association.setstate(value) Then
                    __bAss = value
                End If

            End If
        End Set
    End Property

    Private ___bAss As Boolean

    Private Property __bAss As Boolean
        Get
            Return ___bAss
        End Get
        Set(ByVal value As Boolean)
            If value Then
                btAss.Text = "Remove Association with .Z80 and .asm Files"
            Else
                btAss.Text = "Associate with .Z80 and .asm Files"
            End If

            ___bAss = value
        End Set
    End Property

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click

        If IO.Directory.Exists(tbWorkpath.Text) Then
            FolderBrowserDialog1.SelectedPath = tbWorkpath.Text
        End If

        If FolderBrowserDialog1.ShowDialog() = System.Windows.Forms.DialogResult.OK Then
            tbWorkpath.Text = FolderBrowserDialog1.SelectedPath
        End If

    End Sub

    Private Sub btNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btNew.Click
        _bNewdoc = True
    End Sub

    Private Sub Preferences_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The constructor only sets the flag; the close happens here, when the form loads.
        If _bClose = True Then
            OK_Button_Click(Nothing, Nothing)
        End If
    End Sub

    Private Sub btAss_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btAss.Click
        _bAss = Not _bAss
    End Sub
End Class
