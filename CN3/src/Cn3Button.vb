' Paints a custom button control by hand and turns stored color strings into Color values. OnPaint
' passes the graphics context, the stored back color and the text to DrawButton. DrawButton draws
' an outline, fills the client area and draws the text wrapped inside it. GetColor is shared and
' needs no instance: Firkant calls it to turn a "#RRGGBB" string, or one of a fixed list of
' numeric color strings, into a Color.
Imports System.Drawing
Public Class Cn3Button
    Inherits System.Windows.Forms.Control

    Private m_BackColor As Color
    Private m_WordWrap As Boolean

    ''' <summary>
    ''' The value is kept only in m_BackColor, which OnPaint hands to DrawButton. Neither setter
    ''' here invalidates the control, so a change shows only on the next repaint.
    ''' </summary>
    Public Overrides Property BackColor() As Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal Value As Color)
            m_BackColor = Value
        End Set
    End Property

    Public Property WordWrap() As Boolean
        Get
            Return m_WordWrap
        End Get
        Set(ByVal Value As Boolean)
            m_WordWrap = Value
        End Set
    End Property

    ''' <summary>
    ''' The custom drawing runs before the base call, so handlers of the Paint event draw on top of
    ''' the button.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        DrawButton(e.Graphics, m_BackColor, Text)
        MyBase.OnPaint(e)
    End Sub
    Public Sub DrawButton(ByVal g As Graphics, ByVal BackColor As Color, ByVal Text As String)
        Dim height As Integer
        Dim width As Integer
        Dim x, y As Integer
        Dim font As Font
        Dim brushFyll As Brush
        Dim LinjeStr1 As String = ""
        Dim LinjeStr2 As String = ""
        Dim LinjeStr3 As String = ""
        ' The brush and the font are created on every paint and disposed at the end of the method.
        brushFyll = New SolidBrush(BackColor)
        y = Me.ClientRectangle.Top
        x = Me.ClientRectangle.Left
        width = Me.ClientRectangle.Width
        height = Me.ClientRectangle.Height
        ' The outline is drawn first, so the fill that follows covers any part of it that lies
        ' inside the client rectangle.
        g.DrawRectangle(Pens.Black, x - 2, y + 2, width + 2, height + 2)
        g.FillRectangle(brushFyll, x, y, width, height)
        font = New Font("Verdana", 8, FontStyle.Regular)
        If Me.Text.Length > 0 Then
            ' The layout rectangle is twice the control height. The text therefore wraps at the
            ' control width, and lines can run past the bottom of the visible area.
            g.DrawString(Me.Text, font, Brushes.Black, New RectangleF(x + 1, y, width, height * 2))
            ' This runs only for text of two or more characters. The three line strings start
            ' empty and are passed by reference.
            If m_WordWrap And Me.Text.Length > 1 Then
                BeregnTxtStr(LinjeStr1, LinjeStr2, LinjeStr3)
            End If
        End If
        brushFyll.Dispose()
        font.Dispose()
    End Sub
    Private Sub BeregnTxtStr(ByRef str1 As String, ByRef str2 As String, ByRef str3 As String)
        'Beregner linjebrekk
        'Oppdeling på space eller bindestrek
        Dim strTmp() As String
        Dim TurnBlank() As Char = {"-"c, " "c}
        Dim i As Integer

        strTmp = Me.Text.Split(TurnBlank)
        If strTmp.Length <= 3 Then
            For i = 0 To strTmp.Length
            Next
        End If
    End Sub

    ''' <summary>
    ''' A "#" followed by exactly six characters is read as three hex pairs, so "#FF8000" gives red
    ''' 255, green 128 and blue 0. A character that is not a hex digit makes Convert.ToInt32 throw;
    ''' it does not fall through to the list below.
    ''' </summary>
    Public Shared Function GetColor(ByVal strColor As String) As Color

        If (strColor.StartsWith("#") And strColor.Length = 7) Then
            Return Color.FromArgb(Convert.ToInt32(strColor.Substring(1, 2), 16), _
                            Convert.ToInt32(strColor.Substring(3, 2), 16), _
                            Convert.ToInt32(strColor.Substring(5, 2), 16))

        End If

        ' Any other string must match one entry exactly as written, including the "&H" prefix and
        ' trailing "&" where present. Every string that matches no entry returns Purple.
        Select Case strColor

            Case "&H0&"
                Return Color.Black
            Case "&HFF00&"   'Grønn
                Return Color.Lime
            Case "&HFF&"    'Rød
                Return Color.Red
            Case "&HFFFF&"   'Gul
                Return Color.Yellow
            Case "&H8000000F"   'Lyse grå
                Return Color.LightGray
            Case "&H80C0FF"   'Oransj
                Return Color.Orange
            Case "&H80000005"
                Return Color.White
            Case "&HFF0000"
                Return Color.Blue
            Case "&H808080"
                Return Color.LightGray
            Case "&HC0C0C0"
                Return Color.DarkGray
            Case "65535"
                Return Color.Yellow
            Case "65280"   'Grønn
                Return Color.Lime
            Case "-2147483633"   'Lyse grå
                Return Color.LightGray
            Case "16777215"
                Return Color.White
            Case "16711680"
                Return Color.Blue
            Case "0"
                Return Color.Black
            Case "255"
                Return Color.Red
            Case Else
                Return Color.Purple


        End Select


    End Function
End Class
