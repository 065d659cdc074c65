' Holds one RGB colour and converts it between three forms: an RTF colour-table entry
' ("\redN\greenN\blueN"), a "R:G:B" display string and a System.Drawing.Color. The RTF constructor
' parses the components and keeps the input text verbatim. The string constructor and setrgb parse
' "R:G:B" and rebuild the RTF entry through creatertfrgb. Each rebuild keeps the entry it
' replaces, and rtfrgbold hands that entry out once.
Imports System.Text.RegularExpressions
Imports System.Drawing

Public Class colr
    Private _rtfrgb As String
    Private _rtfrgbold As String
    Private _number As Byte
    Private _iRed As Byte
    Private _iGreen As Byte
    Private _iBlue As Byte

    Sub New(ByVal rtfrbgstr As String, numberbyte As Byte)
        ' If the text holds no red/green/blue triple, the components stay 0 but the text is still
        ' stored as the entry. A component above 255 makes the Byte conversion throw, and this
        ' constructor does not catch it.
        If Regex.IsMatch(rtfrbgstr, "\\red\d+\\green\d+\\blue\d+") = True Then
            Dim thismatch As Match
            thismatch = Regex.Match(rtfrbgstr, "\\red(?<red>\d+)\\green(?<green>\d+)\\blue(?<blue>\d+)")
            _iRed = thismatch.Groups("red").Value
            _iGreen = thismatch.Groups("green").Value
            _iBlue = thismatch.Groups("blue").Value
        End If
        _rtfrgb = rtfrbgstr
        _number = numberbyte
        _rtfrgbold = Nothing
    End Sub

    Sub New(ByVal rgbstr As String)
        Try
            ' number becomes 1 when a triple parses, for example "12:34:56", and 0 otherwise. A
            ' component such as 300 throws on conversion, and the Catch also sets 0.
            If setrgb(rgbstr) = True Then
                _number = 1
            Else
                _number = 0
            End If
        Catch ex As Exception
            Number = 0
        End Try
        _rtfrgbold = Nothing
    End Sub

    Private Sub creatertfrgb()
        If _rtfrgb IsNot Nothing Then _rtfrgbold = _rtfrgb
        ' For 255, 0 and 16 this builds "\red255\green0\blue16;", with a trailing semicolon that
        ' the first constructor never adds.
        _rtfrgb = "\red" & _iRed & "\green" & _iGreen & "\blue" & _iBlue & ";"
    End Sub

    Public ReadOnly Property color() As Color
        Get
            Return Color.FromArgb(_iRed, _iGreen, _iBlue)
        End Get
    End Property

    Public ReadOnly Property rtfrgb() As String
        Get
            Return _rtfrgb
        End Get
    End Property

    Public ReadOnly Property rtfrgbold() As String
        Get
            If _rtfrgbold Is Nothing Then Return ""
            ' Read-once: the first read after a change returns the replaced entry and then empties
            ' it, so later reads return "" until setrgb runs again.
            rtfrgbold = _rtfrgbold
            _rtfrgbold = ""
        End Get
    End Property

    Public ReadOnly Property disprgb() As String
        Get
            Return _iRed & ":" & _iGreen & ":" & _iBlue
        End Get
    End Property

    Public Property number() As Byte
        Get
            Return _number
        End Get
        Set(ByVal value As Byte)
            _number = value
        End Set
    End Property

    Public Function setrgb(ByVal sRGB As String) As Boolean
        ' The pattern is not anchored, so the first digit triple anywhere in the text is used;
        ' "x1:2:3y" gives 1, 2 and 3.
        If Regex.IsMatch(sRGB, "(?<red>\d+)\:(?<green>\d+):(?<blue>\d+)") = True Then
            Dim thismatch As Match
            thismatch = Regex.Match(sRGB, "(?<red>\d+)\:(?<green>\d+):(?<blue>\d+)")
            _iRed = thismatch.Groups("red").Value
            _iGreen = thismatch.Groups("green").Value
            _iBlue = thismatch.Groups("blue").Value
            creatertfrgb()
            Return True
        Else
            Return False
        End If
    End Function
End Class
