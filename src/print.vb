' Prints rich text in two ways. Print converts a print event's page and margin bounds from
' hundredths of an inch to twips. It then sends EM_FORMATRANGE so the control lays out or draws a
' character range on the printer's device context. printdocumentrtb draws the text itself, one
' character at a time, each in its own font. It does this by moving a one-character selection
' along the text, then restores the user's selection.
Imports System.Runtime.InteropServices
Imports System.Drawing.Printing

Friend Module print

#Region "Private Constants, Structures and API"

    ''' <summary>
    ''' A margin bound of 100, one inch, becomes 1440 twips.
    ''' </summary>
    Private Const AnInch As Double = 14.4 'Number of twips in a hundredth of an inch

    'WinAPI constants

    Private Const WM_USER As Integer = &H400

    ''' <summary>
    ''' With WM_USER at &amp;H400 this is &amp;H439.
    ''' </summary>
    Private Const EM_FORMATRANGE As Integer = (WM_USER + 57)

    'WinAPI structures

    <StructLayout(LayoutKind.Sequential)>
    Private Structure CHARRANGE
        Public cpMin As Integer
        Public cpMax As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Private Structure FORMATRANGE
        Public hdc As IntPtr
        Public hdcTarget As IntPtr
        Public rc As RECT
        Public rcPage As RECT
        Public chrg As CHARRANGE
    End Structure


    'WinAPI functions

    Private Declare Function SendMessage Lib "USER32" Alias "SendMessageA" (ByVal hWnd As IntPtr, ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr

#End Region

#Region "Helper Function"

    ''' <summary>
    ''' The control's reply is the index just past the last character that fits, so a caller can
    ''' pass it back as charFrom for the next page.
    ''' </summary>
    Public Function Print(ByRef rtb As RTBdoublebuff, ByVal charFrom As Integer, ByVal charTo As Integer, ByVal e As PrintPageEventArgs, ByVal bPrint As Boolean) As Integer

        'To print the boundary of the page.

        Dim rectToPrint As RECT

        Dim rectPage As RECT

        'Calculate the area to render and print.

        rectToPrint.Top = AnInch * e.MarginBounds.Top

        rectToPrint.Bottom = AnInch * e.MarginBounds.Bottom

        rectToPrint.Left = AnInch * e.MarginBounds.Left

        rectToPrint.Right = AnInch * e.MarginBounds.Right

        'Calculate the size of the page.

        rectPage.Top = AnInch * e.PageBounds.Top

        rectPage.Bottom = AnInch * e.PageBounds.Bottom

        rectPage.Left = AnInch * e.PageBounds.Left

        rectPage.Right = AnInch * e.PageBounds.Right

        Dim hdc As IntPtr = e.Graphics.GetHdc()

        Dim fmtRange As New FORMATRANGE

        Dim chrg As CHARRANGE

        chrg.cpMin = charFrom

        chrg.cpMax = charTo

        fmtRange.chrg = chrg

        fmtRange.hdc = hdc

        ' Using the printer's context both to draw and to measure lays the text out for the
        ' printer rather than the screen.
        fmtRange.hdcTarget = hdc

        fmtRange.rc = rectToPrint

        fmtRange.rcPage = rectPage

        Dim res As IntPtr = IntPtr.Zero

        Dim draw As Integer

        ' A non-zero wParam renders the range; zero only measures it.
        If bPrint = True Then
            draw = 1
        Else
            draw = 0
        End If

        Dim wParam As IntPtr

        Dim lParam As IntPtr = IntPtr.Zero

        ' SendMessage takes the structure as a pointer, so it is copied into unmanaged memory and
        ' freed once the synchronous call returns.
        lParam = Marshal.AllocCoTaskMem(Marshal.SizeOf(fmtRange))

        Marshal.StructureToPtr(fmtRange, lParam, False)

        wParam = New IntPtr(draw)

        res = SendMessage(hWnd:=rtb.Handle, msg:=EM_FORMATRANGE, wp:=wParam, lp:=lParam)

        Marshal.FreeCoTaskMem(lParam)

        ' The handle from GetHdc has to be released before the Graphics object is drawn on again.
        e.Graphics.ReleaseHdc(hdc)

        Return res.ToInt32

    End Function

#End Region

End Module
Public Class printdocumentrtb
    Inherits PrintDocument

    Private rtb As RichTextBox

    Public Sub New(ByRef richtxtbox As RichTextBox)

        rtb = richtxtbox

    End Sub

    Protected Overrides Sub OnPrintPage(e As PrintPageEventArgs)

        MyBase.OnPrintPage(e)

        Dim f = rtb.Font

        Dim selstart As Integer = rtb.SelectionStart

        Dim sellen As Integer = rtb.SelectionLength

        ' Each character goes after the one before it on its line, from the margins on.
        Dim x As Single = e.MarginBounds.Left
        Dim y As Single = e.MarginBounds.Top
        ' GenericTypographic drops the extra padding, so characters sit tight.
        ' MeasureTrailingSpaces keeps a lone space from measuring zero wide.
        Dim fmt As New StringFormat(StringFormat.GenericTypographic)
        fmt.FormatFlags = fmt.FormatFlags Or StringFormatFlags.MeasureTrailingSpaces

        ' The field is typed RichTextBox, so these selection calls reach the base members even
        ' when an RTBdoublebuff is passed in. A one-character selection makes SelectionFont the
        ' font of character i.
        rtb.SelectionLength = 1

        Dim text As String = rtb.Text

        For i = 0 To text.Length - 1

            rtb.SelectionStart = i

            Dim c As String = text(i)

            If c = vbLf Then
                x = e.MarginBounds.Left
                ' Lines advance by the control's font height, not by the fonts of the characters
                ' on them.
                y += f.GetHeight(e.Graphics)
                Continue For
            End If

            e.Graphics.DrawString(c, rtb.SelectionFont, Brushes.Black, x, y, fmt)

            x += e.Graphics.MeasureString(c, rtb.SelectionFont, 0, fmt).Width

        Next

        ' Puts back the selection saved before the loop moved it.
        rtb.Select(selstart, sellen)

        ' All the text goes on this one page.
        e.HasMorePages = False

    End Sub
End Class
