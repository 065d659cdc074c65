Imports System.Text.RegularExpressions

Public Class RTBdoublebuff
    Inherits RichTextBox

    ''' <summary>
    ''' The editor's colours (Options.colors): entry number n of the colour table that Rtf hands
    ''' out, so that \cfn from getstarttotype fits the text around it.
    ''' </summary>
    Public colors As Collection

    Public Sub New()
        MyBase.New()
        ' Paints through an off-screen buffer to reduce flicker while the text is redrawn.
        MyBase.DoubleBuffered = True
    End Sub

    ''' <summary>
    ''' Mono's setter can leave a stale selection behind; this one keeps the selection's length.
    ''' </summary>
    Public Shadows Property SelectionStart As Integer
        Get
            Return MyBase.SelectionStart
        End Get
        Set(value As Integer)
            [Select](value, SelectionLength)
        End Set
    End Property

    ''' <summary>
    ''' Mono's SelectionLength counts each line break in the selection twice; this one counts the
    ''' selected characters as Text and SelectionStart do.
    ''' </summary>
    Public Shadows Property SelectionLength As Integer
        Get
            Return SelectedText.Length
        End Get
        Set(value As Integer)
            [Select](SelectionStart, value)
        End Set
    End Property

    ''' <summary>
    ''' The RTF colour table of colors: the empty entry 0 for the plain colour, then each colour at
    ''' its number.
    ''' </summary>
    Public ReadOnly Property colortable As String
        Get
            Dim table(colors.Count) As String
            For Each c As colr In colors
                table(c.number) = c.rtfrgb
            Next
            Return "{\colortbl ;" & String.Join("", table, 1, colors.Count) & "}"
        End Get
    End Property

    ''' <summary>
    ''' Mono writes a colour table of the colours in use only, numbered from 0 in the order they
    ''' occur, and a \par after the last line that its reader takes as one more line. The getter
    ''' gives the RTF with colortable instead, an explicit \cf at the start of each line and the
    ''' character format before the first \fs, so that getlinetoedit can cut it into lines and put
    ''' them back; the setter drops the last \par.
    ''' </summary>
    Public Shadows Property Rtf As String
        Get
            Dim s As String = MyBase.Rtf
            ' Mono leaves the last braces of a run of text unescaped; the body after \pard holds no
            ' groups, so every bare brace there but the closing one is text.
            Dim body As Integer = s.IndexOf("\pard"), last As Integer = s.LastIndexOf("}"c)
            If body >= 0 Then s = s.Substring(0, body) & Regex.Replace(s.Substring(body, last - body), "\\[\\{}]|[{}]",
                Function(m As Match) If(m.Length = 1, "\" & m.Value, m.Value)) & s.Substring(last)
            If colors Is Nothing Then Return s
            Dim ours As String = colortable
            Dim table() As String = ours.Split(";"c)
            Dim tbl As Match = Regex.Match(s, "\{\\colortbl ?([^}]*)\}\n?")
            Dim map As New List(Of Integer)
            For Each entry As String In tbl.Groups(1).Value.Split(";"c)
                map.Add(Math.Max(0, Array.IndexOf(table, entry)))
            Next
            If tbl.Success Then s = s.Remove(tbl.Index, tbl.Length)
            Dim fonts As Match = Regex.Match(s, "\{\\fonttbl(\{[^}]*\})*\}\n?")
            s = s.Insert(fonts.Index + fonts.Length, ours & vbLf)
            Dim cur As Integer = map(0)
            Return Regex.Replace(s, "\\\\|\\cf(\d+) ?|\\par\n|(\\fs\d+)((?:\\(?:b|i|ul|strike)(?![a-z]))*) ?",
                Function(m As Match) As String
                    If m.Value = "\\" Then Return m.Value
                    If m.Groups(1).Success Then
                        cur = map(Math.Min(CInt(m.Groups(1).Value), map.Count - 1))
                        Return "\cf" & cur & " "
                    End If
                    If m.Groups(2).Success Then Return m.Groups(3).Value & m.Groups(2).Value & "\cf" & cur & " "
                    Return m.Value & "\cf" & cur & " "
                End Function)
        End Get
        Set(value As String)
            MyBase.Rtf = Regex.Replace(value, "\\par\s*(\\cf\d+ ?)?\}\s*$", "}")
        End Set
    End Property
End Class
