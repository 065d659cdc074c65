''' <summary>
''' A modal dialog that edits a copy of the caller's Options: four colour entries keyed "comm",
''' "tasm", "instr" and "man", plus a font. On load, each text box is filled with its colour's
''' disprgb string. Typing, the colour picker or the Defaults button then rewrite that text, and
''' each change repaints the box in the parsed colour. Font edits go straight into the copy through
''' setfontstring and are pushed to every box by fontchg. OK writes the box texts back with setrgb,
''' and the caller reads the result through the Options property.
''' </summary>
Public Class Customizedialog1

    Dim _tbcol As Collection
    Dim _opt As Options

    Sub New(ByVal oPT As Options)
        ' Builds a new Options from the argument's path, colours and font, so the font assignments
        ' made later in the dialog land on this instance rather than on oPT.
        _opt = New Options(oPT.Workpath, oPT.colors, oPT.font)
        InitializeComponent()
        Me.Icon = Form1.ICN

    End Sub
    Public ReadOnly Property Options() As Options
        Get
            Return _opt
        End Get

    End Property


    Private Sub Customizedialog_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        tbcomm.Text = (CType(_opt.colors("comm"), colr).disprgb)
        tbtasm.Text = (CType(_opt.colors("tasm"), colr).disprgb)
        tbinstr.Text = (CType(_opt.colors("instr"), colr).disprgb)
        tbman.Text = (CType(_opt.colors("man"), colr).disprgb)
        fontchg()
        tbFont.Text = _opt.Fontstring
    End Sub

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click

        ' Colours are stored only here, on OK; until then they exist only as text in the boxes.
        CType(_opt.colors("comm"), colr).setrgb(tbcomm.Text)
        CType(_opt.colors("tasm"), colr).setrgb(tbtasm.Text)
        CType(_opt.colors("instr"), colr).setrgb(tbinstr.Text)
        CType(_opt.colors("man"), colr).setrgb(tbman.Text)
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub tb_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tbman.TextChanged, tbinstr.TextChanged, tbcomm.TextChanged, tbtasm.TextChanged
        txtchg(CType(sender, TextBox))

    End Sub

    Private Sub txtchg(ByRef tb As TextBox)
        Dim ctmp As New colr(tb.Text)

        ' Only when the parsed colr reports number 1 is the box painted in that colour; any other
        ' result falls back to black.
        If ctmp.number = 1 Then

            tb.ForeColor = ctmp.color
        Else

            tb.ForeColor = System.Drawing.Color.Black
        End If


    End Sub
    Private Sub dispcolordialog(ByRef tb As TextBox)
        With ColorDialog1
            .Color = tb.ForeColor
            If .ShowDialog = DialogResult.OK Then
                ' Writes the chosen colour as decimal "R:G:B", e.g. pure red gives "255:0:0", the
                ' same form the Defaults button uses; setting Text raises TextChanged, which
                ' recolours the box.
                tb.Text = .Color.R.ToString & ":" & .Color.G.ToString & ":" & .Color.B.ToString
            End If
        End With


    End Sub

    Private Sub btman_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btman.Click
        dispcolordialog(tbman)
    End Sub

    Private Sub btinstr_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btinstr.Click
        dispcolordialog(tbinstr)
    End Sub

    Private Sub btcomm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btcomm.Click
        dispcolordialog(tbcomm)
    End Sub

    Private Sub bttasm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bttasm.Click
        dispcolordialog(tbtasm)
    End Sub

    Private Sub btDefaults_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btDefaults.Click
        ' Each assignment raises tb_TextChanged, so the boxes are recoloured immediately.
        tbcomm.Text = "255:0:0"
        tbtasm.Text = "128:0:0"
        tbinstr.Text = "0:0:255"
        tbman.Text = "0:128:0"

        ' Setting this text raises tbFont_TextChanged, which applies the string through
        ' setfontstring when it parses.
        tbFont.Text = "Microsoft Sans Serif,10,1,0,0"
        fontchg()

    End Sub

    Private Sub fontchg()
        tbcomm.Font = _opt.font
        tbtasm.Font = _opt.font
        tbinstr.Font = _opt.font
        tbman.Font = _opt.font
        tbFont.Font = _opt.font
    End Sub

    Private Sub btFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btFont.Click
        With FontDialog1
            .Font = _opt.font

            If FontDialog1.ShowDialog = DialogResult.OK Then
                _opt.font = .Font

                _opt.setfontstring(_opt.Fontstring)

                fontchg()
                tbFont.Text = _opt.Fontstring
            End If
        End With

    End Sub

    ''' <summary>
    ''' Re-parses the text on leaving the field and reapplies the font whether or not parsing
    ''' succeeded.
    ''' </summary>
    Private Sub tbFont_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFont.LostFocus
        _opt.setfontstring(tbFont.Text)
        fontchg()

    End Sub

    Private Sub tbFont_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbFont.TextChanged
        Dim cur As Integer
        cur = tbFont.SelectionStart
        ' The font is applied only when setfontstring accepts the text. The saved caret position
        ' is restored afterwards, but only if it still lies within the text.
        If _opt.setfontstring(tbFont.Text) Then
            fontchg()

            If cur <= tbFont.TextLength Then
                tbFont.SelectionStart = cur

            End If
        End If

    End Sub
End Class
