' Holds the editor's settings: a working directory that must contain tasm.exe, four named token
' colors and a font. They are saved and loaded as XML in asm.config beside the executable. Both
' constructors start from the defaults in realnew. Every path assignment goes through the
' validating private _sWorkpath setter, which shows a message and clears _bRet instead of storing
' a bad value. ReadMe sets _bRet to True before parsing, so its result turns False when the file's
' path is rejected.
Imports System.Xml
Imports System.Text.RegularExpressions

Public Class Options
    Private __sWorkpath As String
    Private _bRet As Boolean
    Public colors As Collection
    Private _font As Font

    Public Sub New()
        realnew()
    End Sub

    ''' <summary>
    ''' The path is validated before the defaults are replaced, and colrs replaces the default
    ''' Collection wholesale, so it needs the keys "man", "comm", "instr" and "tasm" for later
    ''' lookups.
    ''' </summary>
    Public Sub New(ByVal sWorkpath As String, ByVal colrs As Collection, ByVal fnt As Font)
        realnew()
        _sWorkpath = sWorkpath
        colors = colrs
        _font = fnt
    End Sub

    ''' <summary>
    ''' Each colr pairs an RTF color-table entry with the index that getstarttotype writes after
    ''' \cf; numbering starts at 1, leaving \cf0 for the default color.
    ''' </summary>
    Private Sub realnew()
        colors = New Collection
        colors.Add(New colr("\red0\green128\blue0;", 1), "man")
        colors.Add(New colr("\red255\green0\blue0;", 2), "comm")
        colors.Add(New colr("\red0\green0\blue255;", 3), "instr")
        colors.Add(New colr("\red128\green0\blue0;", 4), "tasm")
        _font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
    End Sub

    Public Property font() As Font
        Get
            Return _font
        End Get
        Set(ByVal Value As Font)
            _font = Value
        End Set
    End Property

    Public Property Workpath() As String
        Get
            Return _sWorkpath
        End Get
        Set(ByVal Value As String)
            _sWorkpath = Value
            ' A rejected value leaves the old path in place, so the comparison differs and an
            ' exception follows the message box; Nothing is ignored and throws only when a
            ' non-empty path is already stored.
            If _sWorkpath <> Value Then
                Throw New Exception
            End If
        End Set
    End Property

    Private Property _sWorkpath() As String
        Get
            Return __sWorkpath
        End Get
        Set(ByVal Value As String)
            If Value Is Nothing Then
                Exit Property
            End If
            If IO.Directory.Exists(Value) Then
                If IO.File.Exists(IO.Path.Combine(Value, "tasm.exe")) = False Then
                    MsgBox("tasm.exe could not be found in workpath!", MsgBoxStyle.Critical)
                    _bRet = False
                Else
                    __sWorkpath = Value
                End If
            Else
                MsgBox("Workpath does not exist", MsgBoxStyle.Critical)
                _bRet = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' The format is name,size,bold,italic,underline with 1/0 flags, and CInt rounds the size, so a
    ''' 10.5 point font is stored as 10.
    ''' </summary>
    Public ReadOnly Property Fontstring() As String
        Get
            Return _font.Name & "," & CInt(_font.Size) & "," & IIf(_font.Bold, 1, 0).ToString & "," & IIf(_font.Italic, 1, 0).ToString & "," & IIf(_font.Underline, 1, 0).ToString
        End Get
    End Property

    ''' <summary>
    ''' The bold field is added as a number, while italic and underline are converted to Boolean and
    ''' add 2 and 4, matching the FontStyle flag values. For example, "X,12,1,1,0" gives size 12
    ''' with Bold and Italic. Any parse or Font error returns False and keeps the old font.
    ''' </summary>
    Public Function setfontstring(ByVal value As String) As Boolean
        Try
            Dim matchinfo As Match = Regex.Match(value, "(?<name>[^,]+),(?<size>[^,]+),(?<bold>[^,]+),(?<italic>[^,]+),(?<underline>[^,]+)")
            If matchinfo.Success Then
                _font = New Font(matchinfo.Groups.Item("name").Value, CType(matchinfo.Groups.Item("size").Value, Single), CType(CType(matchinfo.Groups.Item("bold").Value, Integer) + CType(IIf(CType(matchinfo.Groups.Item("italic").Value, Boolean), 2, 0), Integer) + CType(IIf(CType(matchinfo.Groups.Item("underline").Value, Boolean), 4, 0), Integer), FontStyle))
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Overwrites asm.config with a Configs element holding Workpath and a Colors element holding
    ''' the four colors through disprgb plus Fontstring; any exception becomes False.
    ''' </summary>
    Public Function WriteMe() As Boolean
        Try
            Dim xmlsetting As New XmlWriterSettings
            xmlsetting.Indent = True

            Dim xml As XmlWriter = XmlWriter.Create(IO.Path.Combine(Application.StartupPath, "asm.config"), xmlsetting)
            xml.WriteStartDocument()
            xml.WriteStartElement("Root")
            xml.WriteStartElement("Configs")
            xml.WriteAttributeString("Workpath", _sWorkpath)
            xml.WriteEndElement()
            xml.WriteStartElement("Colors")
            xml.WriteAttributeString("man", CType(colors.Item("man"), colr).disprgb)
            xml.WriteAttributeString("tasm", CType(colors.Item("tasm"), colr).disprgb)
            xml.WriteAttributeString("instr", CType(colors.Item("instr"), colr).disprgb)
            xml.WriteAttributeString("comm", CType(colors.Item("comm"), colr).disprgb)
            xml.WriteAttributeString("font", Fontstring)
            xml.WriteEndElement()
            xml.WriteEndElement()
            xml.WriteEndDocument()
            xml.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Returns False when asm.config is absent or its XML fails to parse; otherwise it returns
    ''' _bRet, which stays True unless the setter rejected the file's path.
    ''' </summary>
    Public Function ReadMe() As Boolean
        Try
            Dim settingsinfo As New IO.FileInfo(IO.Path.Combine(Application.StartupPath, "asm.config"))
            If settingsinfo.Exists Then
                _bRet = True
                Dim fileread As System.IO.Stream = settingsinfo.Open(IO.FileMode.Open, IO.FileAccess.Read)
                Try
                    Dim xmlreadero As XmlReader = XmlReader.Create(fileread)
                    While xmlreadero.Read
                        With xmlreadero
                            Select Case .NodeType
                                Case XmlNodeType.Element
                                    Select Case .Name
                                        Case "Configs"
                                            If .MoveToAttribute("Workpath") Then
                                                _sWorkpath = .Value
                                            Else
                                                ' The setter ignores Nothing, so a Configs element
                                                ' without Workpath keeps the current path.
                                                _sWorkpath = Nothing
                                            End If
                                        Case "Colors"
                                            ' A failure on one attribute skips the remaining
                                            ' Colors attributes, but reading continues with the
                                            ' next node.
                                            Try
                                                If .MoveToAttribute("man") Then
                                                    CType(colors.Item("man"), colr).setrgb(.Value)
                                                End If
                                                If .MoveToAttribute("tasm") Then
                                                    CType(colors.Item("tasm"), colr).setrgb(.Value)
                                                End If
                                                If .MoveToAttribute("instr") Then
                                                    CType(colors.Item("instr"), colr).setrgb(.Value)
                                                End If
                                                If .MoveToAttribute("comm") Then
                                                    CType(colors.Item("comm"), colr).setrgb(.Value)
                                                End If
                                                If .MoveToAttribute("font") Then
                                                    ' The result is ignored, so an unparsable font
                                                    ' string leaves the current font unchanged.
                                                    setfontstring(.Value)
                                                End If
                                            Catch bc As Exception

                                            End Try
                                    End Select
                            End Select
                        End With
                    End While
                    fileread.Close()
                Catch xmlex As Exception
                    fileread.Close()
                    Return False
                End Try
                Return _bRet
            End If
            Return False
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "Xml Error")
        End Try
        Return False
    End Function
End Class
