''' <summary>
''' Stores one undo record: an RTF string, an undotypes kind, and the selection start and length
''' passed to the constructor.
''' </summary>
Public Class undoelement
    Public rtf As String
    Public type As undotypes
    Public selectionstart As Integer
    Public selectionlength As Integer

    Sub New(ByRef rtfstr As String, ByRef typ As undotypes, ByRef selstart As Integer, sellen As Integer)
        type = typ
        rtf = rtfstr
        selectionstart = selstart
        selectionlength = sellen
    End Sub
End Class
