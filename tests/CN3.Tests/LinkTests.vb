Imports System.IO
Imports System.Threading

''' <summary>
''' One test per job of the server link, through the running HovedForm and its socket.
''' </summary>
<Collection("Terminal")>
Public Class LinkTests
    Private ReadOnly t As Terminal

    Public Sub New(ByVal t As Terminal)
        Me.t = t
        ' Clears old frames, since frames from earlier tests would otherwise satisfy Vent here.
        t.Toem()
    End Sub

    ''' <summary>Pixels of exactly this colour inside the rectangle.</summary>
    Private Shared Function Antall(ByVal bmp As Bitmap, ByVal omraade As Rectangle, ByVal farge As Color) As Integer
        Dim n As Integer
        ' Math.Min clamps the region to the bitmap, so a caller can pass a rectangle that runs
        ' past the right or bottom edge without GetPixel going out of range.
        For x As Integer = omraade.Left To Math.Min(omraade.Right, bmp.Width) - 1
            For y As Integer = omraade.Top To Math.Min(omraade.Bottom, bmp.Height) - 1
                ' ToArgb is compared because Color equality also weighs the known-colour name, and
                ' pixels read back carry none.
                If bmp.GetPixel(x, y).ToArgb() = farge.ToArgb() Then n += 1
            Next
        Next
        Return n
    End Function

    Private Function Tegnet(ByVal omraade As Rectangle, ByVal farge As Color) As Boolean
        ' Polls the painted bitmap until at least one pixel of the colour appears, within
        ' VentTil's default of 3 seconds.
        Return t.VentTil(Function() Antall(t.Bilde(), omraade, farge) > 0)
    End Function

    <Fact>
    Public Sub Connect_SendsHeadWithIdentity()
        ' The constructor captured the first HEAD. On the first connect, the field after the
        ' identity is empty.
        Assert.Equal("HEAD;" & Terminal.Identitet & ";", t.FoersteHead)
    End Sub

    <Fact>
    Public Sub Text_DrawnAtColumnAndRow_CentredWithoutX()
        t.Send("C")
        ' Fields as the test reads them: text, font, size, a flag, colour &HFFFF& (drawn yellow),
        ' column 2 and row 1.
        t.Send("T;Hei;Tahoma;10;1;&HFFFF&;2;1")
        Dim rad As New Rectangle(0, CInt(DictLinjer(1)), 240, 17)
        Assert.True(Tegnet(rad, Color.Yellow))
        Dim bmp As Bitmap = t.Bilde()
        ' No yellow between x 0 and column 2's left edge shows that the text starts at that
        ' column.
        Assert.Equal(0, Antall(bmp, New Rectangle(0, rad.Top, CInt(dictKar(2)), 17), Color.Yellow))

        ' The column field is empty here, and the test expects the text centred.
        t.Send("T;Midten\Under;Tahoma;10;1;&HFF00&;;3")
        Dim rad3 As New Rectangle(0, CInt(DictLinjer(3)), 240, 17)
        Assert.True(Tegnet(rad3, Color.Lime))
        bmp = t.Bilde()
        Dim venstre As Integer = 240, hoyre As Integer = 0
        For x As Integer = 0 To 239
            If Antall(bmp, New Rectangle(x, rad3.Top, 1, 17), Color.Lime) > 0 Then
                venstre = Math.Min(venstre, x)
                hoyre = x
            End If
        Next
        Dim midten As Integer = t.PaaSkjema(Function() t.Skjema.Width) \ 2
        ' The midpoint of the leftmost and rightmost lime pixel columns must lie within six pixels
        ' of half the form width. For example, a form 240 wide gives a range of 114 to 126.
        Assert.InRange((venstre + hoyre) / 2, midten - 6, midten + 6)
        ' "\" starts the next row.
        Assert.True(Antall(bmp, New Rectangle(0, CInt(DictLinjer(4)), 240, 17), Color.Lime) > 0)
    End Sub

    ''' <summary>Where the cells x, y and w width units by h rows lie, less a pixel each side.</summary>
    Private Function Celler(ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As Rectangle
        ' A width unit is a fortieth of the form width. With w = 5 on a form 240 wide, that gives
        ' 30 pixels, or 28 after one pixel is taken off each side.
        Dim bredde As Integer = CInt(w * t.PaaSkjema(Function() t.Skjema.Width) / 40)
        ' DictLinjer(h) serves as the height of h rows. Trimming a pixel on each side keeps border
        ' pixels out of the exact counts.
        Return New Rectangle(CInt(dictKar(x)) + 1, CInt(DictLinjer(y)) + 1, bredde - 2, CInt(DictLinjer(h)) - 2)
    End Function

    <Fact>
    Public Sub Rectangle_FillsItsCells()
        t.Send("C")
        ' The frame ends with column 10 and row 5, and the test expects a block 5 units wide and 2
        ' rows high there, filled red.
        t.Send("F;0;1;5;2;&HFF&;&HFF&;;10;5")
        Dim omraade As Rectangle = Celler(10, 5, 5, 2)
        Assert.True(Tegnet(omraade, Color.Red))
        Dim bmp As Bitmap = t.Bilde()
        ' Every pixel inside the trimmed cells must be red, not just some of them.
        Assert.Equal(omraade.Width * omraade.Height, Antall(bmp, omraade, Color.Red))
        Assert.Equal(0, Antall(bmp, New Rectangle(0, 0, 240, omraade.Top - 2), Color.Red))
        ' This region runs past the bitmap's right edge, and Antall clamps it.
        Assert.Equal(0, Antall(bmp, New Rectangle(omraade.Right + 2, 0, 240, 209), Color.Red))
    End Sub

    <Fact>
    Public Sub Lines_HorizontalAndVertical()
        t.Send("C")
        ' The length comes third and x, y come last: 200 pixels across from x 10, and 120 pixels
        ' down from y 30.
        t.Send("H;;;200;&HFFFF&;10;150")
        t.Send("V;;;120;&HFF00&;50;30")
        Assert.True(Tegnet(New Rectangle(10, 150, 190, 1), Color.Yellow))
        Dim bmp As Bitmap = t.Bilde()
        ' At least 180 of the 190 pixels checked here, and 85 of the 90 below, leave room for line
        ' ends drawn a little short.
        Assert.True(Antall(bmp, New Rectangle(10, 150, 190, 1), Color.Yellow) >= 180)
        Assert.True(Antall(bmp, New Rectangle(50, 30, 1, 90), Color.Lime) >= 85)
        Assert.Equal(0, Antall(bmp, New Rectangle(0, 0, 240, 149), Color.Yellow))
    End Sub

    <Fact>
    Public Sub RowColour_FillsTheWholeRow()
        t.Send("C")
        t.Send("R;8;&HFF00&")
        Dim rad As Rectangle = Celler(0, 8, 40, 1)
        ' Celler gives 238 pixels starting at x 1. Widening to 239 takes the check to the image's
        ' last column.
        rad.Width = 239
        Assert.True(Tegnet(rad, Color.Lime))
        Assert.Equal(rad.Width * rad.Height, Antall(t.Bilde(), rad, Color.Lime))
    End Sub

    <Fact>
    Public Sub Background_ColoursScreenAndForm()
        t.Send("C")
        t.Send("B;&HFF0000")
        ' &HFF0000 shows blue and &HFF& shows red, so the low byte of the code is red and the high
        ' byte is blue.
        Assert.True(Tegnet(New Rectangle(0, 0, 240, 209), Color.Blue))
        Assert.Equal(Color.Blue, t.PaaSkjema(Function() t.Skjema.BackColor))
        ' The decimal code gives the same colour as its &H form.
        t.Send("B;65535")
        Assert.True(Tegnet(New Rectangle(0, 0, 240, 209), Color.Yellow))
        t.Send("B;0")
        Assert.True(Tegnet(New Rectangle(0, 0, 240, 209), Color.Black))
    End Sub

    <Fact>
    Public Sub Clear_EmptiesTextRectanglesAndLines()
        t.Send("F;0;1;5;2;&HFF&;&HFF&;;10;5")
        t.Send("T;Hei;Tahoma;10;1;&HFFFF&;2;1")
        t.Send("V;;;120;&HFF00&;50;30")
        Assert.True(Tegnet(New Rectangle(50, 30, 1, 90), Color.Lime))
        t.Send("C")
        ' Waits for the lime line to go. It then checks that the red rectangle and the yellow text
        ' went with the same C frame.
        Assert.True(t.VentTil(Function() Antall(t.Bilde(), New Rectangle(0, 0, 240, 209), Color.Lime) = 0))
        Dim bmp As Bitmap = t.Bilde()
        Assert.Equal(0, Antall(bmp, New Rectangle(0, 0, 240, 209), Color.Red))
        Assert.Equal(0, Antall(bmp, New Rectangle(0, 0, 240, 209), Color.Yellow))
    End Sub

    <Fact>
    Public Sub FunctionKey_ShowsLabelAndPressSendsIndex()
        ' The frame carries index 2 and the label "Neste?". The test expects the button to read
        ' "Nesteå" on a lime back colour.
        t.Send("K;2;Neste?;;1;1;&HFF00&")
        Dim knapp As Cn3Button = Nothing
        Assert.True(t.VentTil(Function()
                                  knapp = t.Skjema.Controls.OfType(Of Cn3Button)().FirstOrDefault(Function(b) b.Text = "Nesteå")
                                  Return knapp IsNot Nothing AndAlso knapp.Visible
                              End Function))
        Assert.Equal(Color.Lime, knapp.BackColor)
        ' Hendelse calls OnClick directly, as a tap would. The terminal is expected to answer with
        ' K and the index.
        t.Hendelse(knapp, "OnClick", EventArgs.Empty)
        Assert.Equal("K;2", t.Vent("K;"))
    End Sub

    <Fact>
    Public Sub InputBox_OkEnterAndAvbrytSendTheValue()
        ' With 0 in field two, OK or Enter must answer I;1;value, and Avbryt must answer
        ' I;0;value.
        t.Send("I;0;Tittel;Skriv inn;abc")
        Assert.True(t.VentTil(Function() t.Skjema.pnlInput.Visible))
        t.PaaSkjema(Sub()
                        Assert.Equal("Tittel", t.Skjema.lblOverskrift.Text)
                        Assert.Equal("Skriv inn", t.Skjema.txtMelding.Text)
                        Assert.Equal("abc", t.Skjema.txtInput.Text)
                        t.Skjema.btnOK.PerformClick()
                    End Sub)
        Assert.Equal("I;1;abc", t.Vent("I;"))
        Assert.False(t.PaaSkjema(Function() t.Skjema.pnlInput.Visible))

        ' A "*" in field two must make txtInput mask its text with that character.
        t.Send("I;*;Passord;Skriv inn")
        Assert.True(t.VentTil(Function() t.Skjema.pnlInput.Visible))
        t.PaaSkjema(Sub() t.Skjema.txtInput.Text = "hemmelig")
        Assert.Equal("*"c, t.PaaSkjema(Function() t.Skjema.txtInput.PasswordChar))
        t.Hendelse(t.Skjema.txtInput, "OnKeyUp", New KeyEventArgs(Keys.Enter))
        Assert.Equal("I;1;hemmelig", t.Vent("I;"))

        ' Enter on the form itself answers once.
        t.Send("I;0;Tittel;Enter;def")
        Assert.True(t.VentTil(Function() t.Skjema.pnlInput.Visible))
        t.Hendelse(t.Skjema, "OnKeyDown", New KeyEventArgs(Keys.Enter))
        t.Hendelse(t.Skjema, "OnKeyUp", New KeyEventArgs(Keys.Enter))
        Assert.Equal("I;1;def", t.Vent("I;"))
        Assert.Null(t.Vent("I;", 500))

        t.Send("I;0;Tittel;Avbryt?;x")
        Assert.True(t.VentTil(Function() t.Skjema.pnlInput.Visible))
        t.PaaSkjema(Sub() t.Skjema.btnAvbryt.PerformClick())
        Assert.Equal("I;0;x", t.Vent("I;"))
    End Sub

    <Fact>
    Public Sub TextBox_ShownAndEnterSendsValue()
        ' The test expects this frame to place the box at column 10, row 2.
        t.Send("X;260;20;1300;480")
        Assert.True(t.VentTil(Function() t.Skjema.pnlTekstboks.Visible))
        Assert.Equal(New Point(CInt(dictKar(10)), CInt(DictLinjer(2))), t.PaaSkjema(Function() t.Skjema.pnlTekstboks.Location))
        t.PaaSkjema(Sub() t.Skjema.txtXinputBox.Text = "42")
        t.Hendelse(t.Skjema.txtXinputBox, "OnKeyUp", New KeyEventArgs(Keys.Enter))
        Assert.Equal("X;42", t.Vent("X;"))
        Assert.False(t.PaaSkjema(Function() t.Skjema.pnlTekstboks.Visible))
    End Sub

    <Fact>
    Public Sub Sound_PlaysGivenToneOrPreset()
        Dim ut As New StringWriter()
        Dim foer As TextWriter = Console.Out
        ' Each tone is written to Console.Out, so capturing it shows what each L frame played.
        ' Finally restores the console even if the wait fails.
        Console.SetOut(ut)
        Try
            t.Send("L;1000;200")
            t.Send("L;3")
            t.Send("L;9")
            t.Send("L")
            ' The test waits for 300 Hz because it is the last tone expected.
            Assert.True(t.VentTil(Function() ut.ToString().Contains("Tone 300 Hz")))
        Finally
            Console.SetOut(foer)
        End Try
        ' Four frames give three tones: an explicit 1000 Hz for 200 ms, preset 3 as 2400 Hz for
        ' 500 ms, and 300 Hz for 200 ms. So one of "L;9" and a bare "L" plays nothing.
        Assert.Equal({"Tone 1000 Hz 200 ms", "Tone 2400 Hz 500 ms", "Tone 300 Hz 200 ms"},
                     ut.ToString().Split({Environment.NewLine}, StringSplitOptions.None).Where(Function(l) l.StartsWith("Tone")))

    End Sub

    <Fact>
    Public Sub Tap_SendsColumnAndRow()
        ' A tap at x 20, y 40 is expected to come back as column 2, row 2.
        t.Hendelse(t.Skjema.picTermVindu, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 20, 40, 0))
        Assert.Equal("Z;2;2", t.Vent("Z;"))
        ' Right of the last column boundary is the last column.
        t.Hendelse(t.Skjema.picTermVindu, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 230, 40, 0))
        Assert.Equal("Z;27;2", t.Vent("Z;"))
    End Sub

    <Fact>
    Public Sub Scan_SentToServer_OrIntoOpenInputBox()
        ' The scanner's reader thread takes each added line as one scan. With no box open, the
        ' scan goes to the server as S;0 followed by the code.
        t.Skanner.Linjer.Add("4006381333931")
        Assert.Equal("S;0;4006381333931", t.Vent("S;"))

        t.Send("I;0;Vare;Skann varen")
        Assert.True(t.VentTil(Function() t.Skjema.pnlInput.Visible))
        ' With the box open, the scan is expected in txtInput without its leading "]C0". Andre
        ' then confirms that nothing but SYN went out.
        t.Skanner.Linjer.Add("]C0ABC123")
        Assert.True(t.VentTil(Function() t.Skjema.txtInput.Text = "ABC123"))
        Assert.Empty(t.Andre(500))
        t.PaaSkjema(Sub() t.Skjema.btnAvbryt.PerformClick())
        Assert.Equal("I;0;ABC123", t.Vent("I;"))
    End Sub

    <Fact>
    Public Sub Frames_SplitOrJoinedAcrossReads()
        ' The Sleep keeps this partial frame in a read of its own. The next chunk completes it as
        ' B;&HFF&, carries one whole K frame, and opens a B frame that the third chunk finishes as
        ' B;0.
        t.SendRaa(Chr(2) & "B;&H")
        Thread.Sleep(300)
        t.SendRaa("FF&" & Chr(3) & Chr(2) & "K;4;Delt;;1;1;&HFF&" & Chr(3) & Chr(2) & "B;")
        Assert.True(t.VentTil(Function() t.Skjema.Controls.OfType(Of Cn3Button)().Any(Function(b) b.Text = "Delt")))
        Assert.Equal(Color.Red, t.PaaSkjema(Function() t.Skjema.picTermVindu.BackColor))
        t.SendRaa("0" & Chr(3) & Chr(2) & "C" & Chr(3))

        Assert.True(t.VentTil(Function() t.Skjema.picTermVindu.BackColor = Color.Black))

        ' Bytes that come one a read are all kept until the frame is whole.
        For Each del As String In {Chr(2), "K", ";3;Byte;;1;1;&HFF&" & Chr(3)}
            t.SendRaa(del)
            Thread.Sleep(200)
        Next
        Assert.True(t.VentTil(Function() t.Skjema.Controls.OfType(Of Cn3Button)().Any(Function(b) b.Text = "Byte")))
    End Sub

    <Fact>
    Public Sub Syn_SentEachTick_SilentLinkIsClosedAndReconnected()
        ' With echoes off, the terminal's own SYNs go unanswered. It must send one within 7 s and
        ' close the link within 25 s.
        t.SvarSyn = False
        Try
            t.Send("SYN")
            Assert.Equal("SYN", t.Vent("SYN", 7000))
            Assert.NotNull(t.Vent("(frakoblet)", 25000))
            ' A new address drops the socket while the link is silent; OK then finds no link, and
            ' the next tick connects to the new address.
            t.PaaSkjema(Sub()
                            ' This runs on the form thread, so the PaaSkjema call inside Lagre
                            ' runs directly, because InvokeRequired is False there.
                            Lagre("127.0.0.2")
                            t.Hendelse(t.Skjema.btnOK, "OnClick", EventArgs.Empty)
                            Assert.Equal("Koblet Fra", t.Skjema.lblTilkobling.Text)
                        End Sub)
            Assert.True(t.VentTil(Function() t.Skjema.lblTilkobling.Text = "Ikke kontakt", 8000))
            ' Clears frames from the dropped link before waiting for the HEAD of the new
            ' connection.
            t.Toem()
            Lagre("127.0.0.1")
            Assert.NotNull(t.Vent("HEAD;", 15000))
        Finally
            ' Echoes are turned back on even if the test fails, because every later test shares
            ' this link.
            t.SvarSyn = True
        End Try
        t.Send("SYN")
        Assert.Equal("SYN", t.Vent("SYN", 7000))
    End Sub

    <Fact>
    Public Sub Head_SessionIsSentBackOnReconnect()
        Dim okt As Guid = Guid.NewGuid()
        t.Send("SYN")
        t.Send("HEAD;" & okt.ToString())
        ' The terminal is expected to store the session from the server's HEAD in SessionId.
        Assert.True(t.VentTil(Function() SessionId = okt))
        ' Shutting the socket down forces a reconnect, and the new HEAD must carry the identity
        ' and then the session.
        t.KobleFra()
        Assert.Equal("HEAD;" & Terminal.Identitet & ";" & okt.ToString(), t.Vent("HEAD;", 25000))
        t.Send("SYN")
    End Sub

    Private Sub Lagre(ByVal ip As String)
        t.PaaSkjema(Sub()
                        t.Skjema.btnOppsett.PerformClick()
                        t.Skjema.txtIP.Text = ip
                        t.Skjema.txtPort.Text = t.Port.ToString()
                        t.Skjema.txtId.Text = Terminal.Identitet
                        t.Skjema.btnLagre.PerformClick()
                    End Sub)
    End Sub

    <Fact>
    Public Sub Lagre_WritesSettingsAndReturnsToMainView()
        ' Deleting the file first means the lines read back can only come from this save.
        File.Delete("oppsett.txt")
        Lagre("127.0.0.1")
        ' oppsett.txt must hold the IP, the port and the identity, one per line, the same layout
        ' the Terminal constructor writes.
        Assert.Equal({"127.0.0.1", t.Port.ToString(), Terminal.Identitet}, File.ReadAllLines("oppsett.txt"))
        Assert.True(t.PaaSkjema(Function() t.Skjema.picTermVindu.Visible And Not t.Skjema.OppsettPanel.Visible))
    End Sub
End Class
