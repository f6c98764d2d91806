' Turns the device into a thin terminal for a remote host that sends commands framed as Chr(2),
' fields separated by ";", Chr(3). Received text is gathered in buffer, split into frames and
' dispatched by UtforKommando, which fills the tekst, firkant and Linje queues that
' picTermVindu_Paint replays on each refresh, and which also shows prompts, sets up function
' buttons, plays tones and sets the clock. Taps, function buttons, scans and prompt answers go
' back to the host in the same framing. tmrTilkoblet pings the saved host, creates or reconnects
' the socket and, once the host has sent SYN, sends SYN itself on every tick and closes a
' connection that has stayed silent. timerStatus shows WLAN and IP details, and btnLagre_Click
' saves the address, port and id to oppsett.txt.
Imports System
Imports System.ComponentModel
Imports System.Drawing
Imports System.Text
Imports System.Windows.Forms
Imports System.Net
Imports System.Math

Imports Intermec.DataCollection
Imports Intermec.Device

Imports WLAN._80211API

Public Class HovedForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Used only by tmrTilkoblet_Tick, where a return of 0 counts as reachable and any other value
    ''' puts errorMsg on the status label.
    ''' </summary>
    Private Ping As New PingIP
    ''' <summary>
    ''' Created by tmrTilkoblet_Tick once the host answers a ping. btnLagre_Click sets it back to
    ''' Nothing when the saved IP changes, so the next tick builds a new one for the new address.
    ''' </summary>
    Private WithEvents sock As SDsocket
    ''' <summary>
    ''' Five function buttons, numbered 0 to 4 both in SetupButton and in the "K" frames sent back.
    ''' Each is added to Controls only when a "K" frame first sets it up.
    ''' </summary>
    Private WithEvents Button1 As New Cn3Button
    Private WithEvents Button2 As New Cn3Button
    Private WithEvents Button3 As New Cn3Button
    Private WithEvents Button4 As New Cn3Button
    Private WithEvents Button5 As New Cn3Button
    Private bcr As BarcodeReader
    ''' <summary>
    ''' Draw queues filled by UtforKommando and replayed in picTermVindu_Paint, so anything drawn
    ''' survives repaints until a "C" frame clears all three.
    ''' </summary>
    Private tekst As New TekstQueue(Me)
    Private firkant As New FirkantQueue(Me)
    Private Linje As New LinjeQueue
    Private SettDatoKlokke As New Time
    Private Tegning As DrawShapes
    ''' <summary>
    ''' Set by the socket's connect and disconnect events; the timer only closes and reconnects an
    ''' unconnected socket while this is False.
    ''' </summary>
    Private bConnected As Boolean
    ''' <summary>
    ''' Fields of the frame being handled. UtforKommando sets it before dispatch, and VisTekstBoks,
    ''' VisInputBoks, SettFunksjonsknapp and SettBakgrunnsFarge read it instead of a parameter, so
    ''' they act on whichever frame came last.
    ''' </summary>
    Public args As ArrayEventArgs
    ''' <summary>
    ''' Holds received text after the last Chr(3), so a frame split across two reads is completed by
    ''' the next one.
    ''' </summary>
    Private buffer As String
    ''' <summary>
    ''' False until the host sends "SYN"; from then on the timer sends SYN each tick and enforces
    ''' the silence limit.
    ''' </summary>
    Private DoSyn As Boolean
    ''' <summary>
    ''' Stamped for every frame dispatched, whatever its command, and compared against the 12-second
    ''' limit in tmrTilkoblet_Tick.
    ''' </summary>
    Private LastMessage As DateTime

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Try
            ' When this throws, the error is shown and bcr stays Nothing, which HovedForm_Load
            ' checks before configuring the scanner.
            bcr = New BarcodeReader
            AddHandler bcr.BarcodeRead, AddressOf bcr_BarcodeRead
            bcr.ThreadedRead(True)
        Catch ex As BarcodeReaderException
            MessageBox.Show(ex.Message)
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

#End Region

    Public Shared Sub Main()
        ' Runs the form through its My.Forms default instance.
        Application.Run(My.Forms.HovedForm)
    End Sub


    Private Sub HovedForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Me.Close()
    End Sub


    Private Sub HovedForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Enter Then
            ' Enter anywhere on the form answers the prompt as OK, even when no prompt is showing.
            btnOK_Click(Me, e)
        End If
    End Sub

    Private Sub HovedForm_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles MyBase.KeyPress
    End Sub

    ''' <summary>
    ''' btnOK_Click hides the panel only after a successful send, so when the socket is down the
    ''' panel stays open and KeyUp makes a second attempt.
    ''' </summary>
    Private Sub HovedForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        ' KeyDown has answered an open prompt already and hidden it.
        If e.KeyCode = Keys.Enter And pnlInput.Visible Then
            btnOK_Click(Me, e)
        End If
    End Sub

    Private Sub HovedForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        LoggDebug("Program starter")
        ' Appends major.minor.build of the running assembly to the title.
        Me.Text = Me.Text & " v." & CStr(System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Major) & "." & _
                                    CStr(System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Minor) & "." & _
                                    CStr(System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.Build)
        StatusPanel.Visible = False
        OppsettPanel.Visible = False
        pnlInput.Visible = False
        picTermVindu.Visible = True
        ' Row boundaries: row i starts at Width / 15 * i. With a form 240 wide, rows start at 0,
        ' 16, 32 and so on up to 240.
        For i As Integer = 0 To 15
            Dim Scale As Double = Me.Width / 15 * i
            DictLinjer.Add(i, Scale)
        Next

        ' Column boundaries 8 px apart: column i starts at 8 * i, from 0 to 216.
        ' picTermVindu_MouseDown and VisTekstBoks convert between positions and cells with these.
        For i As Integer = 0 To 27
            Dim Scale As Double = i * 8
            dictKar.Add(i, Scale)
        Next

        If Not bcr Is Nothing Then
            bcr.ContinuesScan = False
            bcr.ScannerEnable = True
        End If

        Me.BackColor = Color.Black
        lblTilkobling.BackColor = Color.Yellow
        ' btnLagre_Click calls this again and compares strIP before and after to detect a new
        ' address.
        HentOppsett()
    End Sub

    Private Sub btnStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnStatus.Click
        VisStatus()
    End Sub

    Private Sub btnOppsett_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOppsett.Click
        VisOppsett()
    End Sub

    Private Sub btnHoved_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHoved.Click
        VisHovedBilde()
    End Sub

    Private Sub btnLagre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnLagre.Click
        Try
            ' The same address check colours txtIP as the user types, so nothing is written while
            ' it shows red.
            If CheckIfStringIsIPadress(txtIP.Text.Trim()) Then
                fs = New IO.FileStream("oppsett.txt", IO.FileMode.OpenOrCreate)
                Dim r As New IO.StreamWriter(fs)
                r.WriteLine(txtIP.Text.Trim)
                r.WriteLine(txtPort.Text.Trim)
                r.WriteLine(txtId.Text.Trim)
                r.Flush()
                r.Close()
                fs.Close()

                Dim ipOld As String = strIP
                HentOppsett()
                VisHovedBilde()
                ' Only a changed IP drops the socket. A changed port or id alone keeps the current
                ' connection until it drops for another reason.
                If ipOld <> strIP Then
                    If sock IsNot Nothing Then
                        sock.Close()
                        sock = Nothing
                    End If
                End If
            Else
                MessageBox.Show("IP adressen er ikke gyldig", "Lagrer Oppsett")
            End If

        Catch ex As Exception
            MessageBox.Show(ex.Message, "Lagre Oppsett")
            Exit Sub
        End Try
    End Sub

    Private Sub tmrTilkoblet_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tmrTilkoblet.Tick
        Dim errorMsg As String = ""

        ' With the 5000 ms tick, 12 seconds means about two ticks passed with no message, and the
        ' socket is closed when DoSyn is set. After an IP change there is no socket until below.
        If DoSyn And LastMessage < (Date.Now - TimeSpan.FromSeconds(12)) And sock IsNot Nothing Then
            sock.Close()
        End If

        ' With no saved address, no connection is attempted and the label reports a setup error.
        If Not (strIP Is Nothing Or strIP = String.Empty) Then
            If Ping.Ping(strIP, errorMsg) = 0 Then
                ' The handler is attached once per socket object, because a new object is made
                ' only after sock has been set to Nothing.
                If sock Is Nothing Then
                    sock = New SDsocket(strIP, CInt(Port), lblTilkobling)
                    AddHandler sock.ReceivedSDdata, AddressOf sock_ReceivedSDdata
                    sock.Connect()
                ElseIf sock.Connected Then
                    lblTilkobling.Text = "Tilkoblet"
                    lblTilkobling.BackColor = Color.Lime
                    ' The heartbeat only starts once the host has sent "SYN"; before that a silent
                    ' connection is never closed.
                    If DoSyn And sock.Connected = True Then
                        sock.Send(Chr(2) & "SYN" & Chr(3))
                    End If
                ElseIf Not bConnected Then
                    If Not sock.Connected Then
                        If bConnected = False Then
                            sock.Close()
                            sock.Connect()
                        End If
                    End If
                End If
            Else
                ' An unreachable host closes a connected socket but keeps the object, so later
                ' ticks reuse it rather than building a new one.
                lblTilkobling.Text = errorMsg
                lblTilkobling.BackColor = Color.Red
                If Not sock Is Nothing Then
                    If sock.Connected = True Then
                        sock.Close()
                    End If
                End If
            End If
        Else
            lblTilkobling.Text = "Feil Oppsett"
            lblTilkobling.BackColor = Color.Red
        End If

    End Sub

    Private Sub VisTekstBoks()
        ' Any failing line is skipped, so a field missing from the lookup tables leaves its value
        ' unscaled instead of aborting.
        On Error Resume Next

        Dim strWidth As String = args.strArray(1)
        Dim strHeight As String = args.strArray(2)
        Dim nX As Integer = args.strArray(3)
        Dim nY As Integer = args.strArray(4)
        ' Fields 3 and 4 are host coordinates scaled to cells: x 650 gives CInt(5) = 5 and
        ' dictKar(5) = 40 px; y 480 on a form 240 wide gives 2 and DictLinjer(2) = 32 px.
        nX = dictKar(CInt(nX / 130))
        nY = DictLinjer(CInt(nY / Me.Width))

        ' Width and height are scaled the same way, e.g. a width of 1300 gives column 10, which is
        ' 80 px.
        strWidth = dictKar(CInt(strWidth / 130))
        strHeight = DictLinjer(CInt(strHeight / Me.Width))

        pnlTekstboks.Location = New Point(nX, nY)
        txtXinputBox.Size = New System.Drawing.Size(strWidth, strHeight)
        pnlTekstboks.Visible = True
        txtXinputBox.Visible = True
        pnlInput.BringToFront()
    End Sub


    Private Sub VisInputBoks()
        Dim Streng As String
        Dim StrInfo As String
        Dim Tittel As String

        ' Field 1 is "*" for hidden input or 0 for plain. Any other number keeps the previous
        ' PasswordChar, and non-numeric text throws here, before the Try, so UtforKommando logs it
        ' and no prompt appears.
        Dim StrOgPassord As String = args.strArray(1)

        Tittel = Utils.Decode(args.strArray(2))
        StrInfo = Utils.Decode(args.strArray(3))
        Streng = String.Empty

        ' A default answer is used only when the frame has exactly five fields.
        If args.strArray.Length = 5 Then Streng = Utils.Decode(args.strArray(4))

        If StrOgPassord = "*" Then
            txtInput.PasswordChar = StrOgPassord
        ElseIf StrOgPassord = 0 Then
            txtInput.PasswordChar = vbNullChar
        End If
        Try

            ' Centred horizontally, a tenth of the form height from the top.
            pnlInput.Location = New Point((Me.Width - pnlInput.Width) / 2, Me.Height / 10)
            lblOverskrift.Text = Tittel
            txtMelding.Text = StrInfo
            btnAvbryt.Visible = True
            btnOK.Visible = True
            txtInput.Text = Streng

            pnlInput.Visible = True
            ' Selecting the default answer lets typing replace it at once.
            txtInput.Focus()
            txtInput.SelectAll()
            pnlInput.BringToFront()
        Catch ex As Exception
            Dim strError As String = ex.Message
        End Try
    End Sub

    Private Sub SetupButton(ByVal button As Cn3Button, ByVal visible As Boolean, ByVal enabled As Boolean)
        Dim index As Integer

        If button Is Button1 Then
            index = 0
        ElseIf button Is Button2 Then
            index = 1
        ElseIf button Is Button3 Then
            index = 2
        ElseIf button Is Button4 Then
            index = 3
        ElseIf button Is Button5 Then
            index = 4
        End If

        button.Visible = visible
        button.Enabled = enabled
        ' The buttons fill the strip under picTermVindu in five equal columns with 2 px gaps. A
        ' form 240 wide gives (240 - 8) / 5 = 46.4, stored as 46, so lefts are 0, 48, 96, 144 and
        ' 192.
        button.Height = Me.Height - picTermVindu.Height - picTermVindu.Top
        button.Width = (Me.Width - 8) / 5
        button.Left = button.Width * index + index * 2
        button.Top = picTermVindu.Top + picTermVindu.Height
        button.WordWrap = True
        button.Font = New Font("Arial Narrow", 8, FontStyle.Regular)
        button.BringToFront()
        Me.Controls.Add(button)
    End Sub

    ''' <summary>
    ''' Field 1 picks button 0–4, field 2 is the encoded label and field 6 is the colour. Field 4
    ''' shows the button and field 5 enables it; both are "1"/"0" flags, and any other value leaves
    ''' the flag False. An index outside 0–4 changes nothing.
    ''' </summary>
    Private Sub SettFunksjonsknapp()
        Dim Streng As String = Utils.Decode(args.strArray(2))
        Dim visible As Boolean
        Dim enabled As Boolean
        Dim vis As String = args.strArray(4)
        Dim ena As String = args.strArray(5)
        Dim colorstr As String = args.strArray(6)
        ' CInt throws on text that is not numeric, and UtforKommando then logs the frame without
        ' changing any button.
        If CInt(vis) = 1 Then
            visible = True
        ElseIf CInt(vis) = 0 Then
            visible = False
        End If

        If CInt(ena) = 1 Then
            enabled = True
        ElseIf CInt(ena) = 0 Then
            enabled = False
        End If

        ' Every "?" left in the decoded label is shown as "å".
        Streng = Streng.Replace("?", "å")
        ' The text field is compared with numbers, so "1" and "01" both select Button2.
        Select Case args.strArray(1)
            Case 0
                Button1.BackColor = Cn3Button.GetColor(colorstr)
                Button1.Text = Streng
                SetupButton(Button1, visible, enabled)
            Case 1
                Button2.BackColor = Cn3Button.GetColor(colorstr)
                Button2.Text = Streng
                SetupButton(Button2, visible, enabled)
            Case 2
                Button3.BackColor = Cn3Button.GetColor(colorstr)
                Button3.Text = Streng
                SetupButton(Button3, visible, enabled)
            Case 3
                Button4.BackColor = Cn3Button.GetColor(colorstr)
                Button4.Text = Streng
                SetupButton(Button4, visible, enabled)
            Case 4
                Button5.BackColor = Cn3Button.GetColor(colorstr)
                Button5.Text = Streng
                SetupButton(Button5, visible, enabled)
        End Select
    End Sub

    Private Sub TegnFirkant()
        ' Only repaints; the rectangle was already queued, and picTermVindu_Paint draws it.
        picTermVindu.Refresh()
    End Sub

    Private Sub SkrivTekst()
        ' Only repaints; the text was already queued, and picTermVindu_Paint draws it.
        picTermVindu.Refresh()
    End Sub

    Private Sub SpillLydSignal(ByVal Arr() As String)

        ' "L;a;b" passes a and b straight to Audio.Tone.Play when the device supports tones. Any
        ' other form picks a preset from field 1, and all presets use the same fixed volume value.
        If Arr.Length = 3 And Audio.Tone.IsAudioToneSupported Then
            Audio.Tone.Play(Convert.ToInt32(Arr(1)), Convert.ToInt32(Arr(2)), CType(&H22222222, Audio.Tone.VOLUME))
        Else
            ' Also reached by a three-field frame on a device without tone support; its number
            ' then matches no Case and nothing plays, like any other unknown preset.
            Dim Type As String = Arr(1)
            Select Case Type
                Case ""
                    If Audio.Tone.IsAudioToneSupported Then
                        Audio.Tone.Play(300, 200, CType(&H22222222, Audio.Tone.VOLUME))
                    End If
                Case "1"
                    If Audio.Tone.IsAudioToneSupported Then
                        Audio.Tone.Play(500, 75, CType(&H22222222, Audio.Tone.VOLUME))
                    End If
                Case "2"
                    If Audio.Tone.IsAudioToneSupported Then
                        Audio.Tone.Play(500, 75, CType(&H22222222, Audio.Tone.VOLUME))
                    End If
                ' Presets 1 and 2 are identical (500 and 75); preset 3 plays 2400 for 500.
                Case "3"
                    If Audio.Tone.IsAudioToneSupported Then
                        Audio.Tone.Play(2400, 500, CType(&H22222222, Audio.Tone.VOLUME))
                    End If
            End Select
        End If
    End Sub

    Private Sub SettKlokke(ByVal Arr() As String)
        Dim Streng As String = Arr(1)
        Dim Arr1() As String
        Dim hHour As UInt16
        Dim mMin As UInt16
        Dim sSec As UInt16
        Try
            ' Expects "HH:MM:SS". A missing part, negative value or text that is not numeric is
            ' caught and the clock stays as it was.
            Arr1 = Streng.Split(":"c)
            Arr1(0) = CInt(Arr1(0))
            hHour = Convert.ToUInt16(Arr1(0))
            mMin = Convert.ToUInt16(Arr1(1))
            sSec = Convert.ToUInt16(Arr1(2))
            SettDatoKlokke.SetTime(hHour, mMin, sSec)
        Catch ex As Exception
            Dim strError As String = ex.Message
        End Try
    End Sub

    Private Sub SetDato(ByVal Arr() As String)
        Dim aAr As UInt16
        Dim dDag As UInt16
        Dim mMnd As UInt16
        Dim Streng As String = Arr(1)
        Dim Arr1() As String
        Try
            ' Expects day first, "DD.MM.YYYY", passed to SetDate in day, month, year order. Any
            ' parse failure leaves the date unchanged.
            Arr1 = Streng.Split("."c)
            dDag = Convert.ToUInt16(Arr1(0))
            mMnd = Convert.ToUInt16(Arr1(1))
            aAr = Convert.ToUInt16(Arr1(2))
            SettDatoKlokke.SetDate(dDag, mMnd, aAr)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SettBakgrunnsFarge()
        On Error Resume Next
        Dim NyFarge As Color = Cn3Button.GetColor(args.strArray(1))
        Me.picTermVindu.BackColor = NyFarge
        ' The form gets the same colour so the margins around picTermVindu match.
        Me.BackColor = NyFarge
        Me.picTermVindu.Refresh()
    End Sub

    Private Sub sock_OnConnected(ByVal obj As Object) Handles sock.OnConnected
        bConnected = True
        ' Every (re)connection announces this terminal before any other traffic.
        SendHeader()
    End Sub

    Private Sub SendHeader()
        Dim sessionText As String = String.Empty
        ' The session id is learned from the host's "HEAD" frame; before one arrives, the field is
        ' left empty, giving "HEAD;<Identity>;".
        If SessionId <> Guid.Empty Then
            sessionText = SessionId.ToString()
        End If
        Dim data As String = Chr(2) & "HEAD;" & Identity & ";" & sessionText & Chr(3)
        sock.Send(data)
    End Sub

    Private Sub sock_OnDisConnected(ByVal obj As Object) Handles sock.OnDisConnected
        bConnected = False
    End Sub

    ''' <summary>
    ''' Raised on a socket thread; the data is handed to the form's thread and added to buffer.
    ''' Each whole frame, Chr(2) fields separated by ";" Chr(3), runs the method for its field 0;
    ''' a part frame waits in buffer for the next read.
    ''' </summary>
    Private Sub sock_ReceivedSDdata(ByVal obj As Object, ByVal e As DataReceivedEventArgs)
        If Me.InvokeRequired Then
            ' Re-enters itself on the form's thread, so buffer and the controls are only touched
            ' there.
            Me.BeginInvoke(New MotattDataEventHandler(AddressOf sock_ReceivedSDdata), obj, e)
            Exit Sub
        End If

        buffer = buffer & e.Message
        Dim slutt As Integer = buffer.IndexOf(Chr(3))
        ' LastIndexOf picks the Chr(2) nearest the Chr(3), so stray text before it is dropped, and
        ' a Chr(3) with no Chr(2) before it just discards that piece. For example, "xx" Chr(2)
        ' "T;1" Chr(3) Chr(2) "C" runs "T;1" and keeps Chr(2) "C" for later.
        Do While slutt >= 0
            Dim start As Integer = buffer.LastIndexOf(Chr(2), slutt)
            If start >= 0 Then
                UtforKommando(buffer.Substring(start + 1, slutt - start - 1).Split(";"c))
            End If
            buffer = buffer.Substring(slutt + 1)
            slutt = buffer.IndexOf(Chr(3))
        Loop
    End Sub

    Private Sub UtforKommando(ByVal felt() As String)
        ' Stamped before dispatch, so even unknown or failing commands count as host traffic for
        ' the silence check.
        LastMessage = Date.Now
        args = New ArrayEventArgs(felt)
        Try
            ' An unknown command is ignored; any exception, such as a short frame or a bad Guid in
            ' "HEAD", is logged and not shown to the user.
            Select Case felt(0)
                Case "C"
                    tekst.Clear()
                    firkant.Clear()
                    Linje.Clear()
                    picTermVindu.Refresh()
                Case "T"
                    tekst.Add(felt)
                    SkrivTekst()
                Case "F"
                    firkant.Add(felt)
                    TegnFirkant()
                Case "H"
                    Linje.Add(felt, LinjeType.Horisontal)
                    picTermVindu.Refresh()
                Case "V"
                    Linje.Add(felt, LinjeType.Vertikal)
                    picTermVindu.Refresh()
                Case "R"
                    ' Fields 1 and 2 are converted to the row index and colour text.
                    ColorLine(felt(1), felt(2))
                    picTermVindu.Refresh()
                Case "B"
                    SettBakgrunnsFarge()
                Case "K"
                    SettFunksjonsknapp()
                Case "I"
                    VisInputBoks()
                Case "X"
                    VisTekstBoks()
                Case "L"
                    ' A bare "L" plays the default preset, as "L;" does.
                    If felt.Length = 1 Then ReDim Preserve felt(1)
                    SpillLydSignal(felt)
                Case "KLOKKE"
                    SettKlokke(felt)
                Case "DATO"
                    SetDato(felt)
                Case "SYN"
                    DoSyn = True
                Case "HEAD"
                    ' The id is sent back in every later HEAD on reconnect.
                    SessionId = New Guid(felt(1))
            End Select
        Catch ex As Exception
            LoggFeilmelding("UtforKommando", ex.Message)
        End Try
    End Sub

    Private Sub ColorLine(ByVal index As Integer, ByVal color As String)
        ' Builds an "F"-style field array so the queue treats it like a host rectangle: fields 1
        ' and 2 are "0", 3 is 40, 4 is 1, 5 and 6 are the colour, 8 is 0 and 9 is the row index.
        ' Fields 0, 7 and 10 stay Nothing, and a "C" frame clears it with the rest.
        Dim fNewArray(10) As String
        fNewArray(1) = "0"
        fNewArray(2) = "0"
        fNewArray(3) = 40
        fNewArray(4) = 1
        'eksisterende
        fNewArray(5) = color
        fNewArray(6) = color
        'Nye
        fNewArray(8) = 0
        fNewArray(9) = index
        firkant.Add(fNewArray)
    End Sub

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        Dim val As String = txtInput.Text.Trim()
        ' OK answers "I;1;text" and Avbryt answers "I;0;text". The panel closes only after a
        ' successful send, so the user can retry once reconnected.
        Dim send As String = Chr(2) + "I;1;" + val + Chr(3)
        If sock IsNot Nothing AndAlso sock.Connected Then
            sock.Send(send)
            txtInput.Text = ""
            pnlInput.Visible = False
        Else
            lblTilkobling.Text = "Koblet Fra"
            lblTilkobling.BackColor = Color.Red
        End If
    End Sub
    Private Sub btnAvbryt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAvbryt.Click
        Dim val As String = txtInput.Text.Trim()
        Dim send As String = Chr(2) + "I;0;" + val + Chr(3)
        If sock IsNot Nothing AndAlso sock.Connected Then
            sock.Send(send)
            txtInput.Text = ""
            pnlInput.Visible = False
        Else
            lblTilkobling.Text = "Koblet Fra"
            lblTilkobling.BackColor = Color.Red
        End If
    End Sub

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Flashes the button black while "K;0" is sent. A button with an empty label sends
        ' nothing, and any exception while sending is ignored before the colour is restored.
        Dim backup As Color = Button1.BackColor

        Cursor.Current = Cursors.WaitCursor
        Button1.BackColor = Color.Black
        Button1.Refresh()

        Try
            If Button1.Text <> "" Then
                Dim msg As String = Chr(2) & "K;" & 0 & Chr(3)
                If sock.Connected Then
                    sock.Send(msg)
                Else
                    lblTilkobling.Text = "Koblet Fra"
                    lblTilkobling.BackColor = Color.Red
                End If
            End If
        Catch ex As Exception
        End Try

        Button1.BackColor = backup
        Button1.Refresh()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Button2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' Same as Button1_Click but sends index 1.
        Dim backup As Color = Button2.BackColor

        Cursor.Current = Cursors.WaitCursor
        Button2.BackColor = Color.Black
        Button2.Refresh()

        Try
            If Button2.Text <> "" Then
                Dim msg As String = Chr(2) & "K;" & 1 & Chr(3)
                If sock.Connected Then
                    sock.Send(msg)
                Else
                    lblTilkobling.Text = "Koblet Fra"
                    lblTilkobling.BackColor = Color.Red
                End If
            End If
        Catch ex As Exception
        End Try

        Button2.BackColor = backup
        Button2.Refresh()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Button3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' Same as Button1_Click but sends index 2.
        Dim backup As Color = Button3.BackColor

        Cursor.Current = Cursors.WaitCursor
        Button3.BackColor = Color.Black
        Button3.Refresh()

        Try
            If Button3.Text <> "" Then
                Dim msg As String = Chr(2) & "K;" & 2 & Chr(3)
                If sock.Connected Then
                    sock.Send(msg)
                Else
                    lblTilkobling.Text = "Koblet Fra"
                    lblTilkobling.BackColor = Color.Red
                End If
            End If
        Catch ex As Exception
        End Try

        Button3.BackColor = backup
        Button3.Refresh()
        Cursor.Current = Cursors.Default
    End Sub

    Private Sub Button4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Same as Button1_Click but sends index 3.
        Dim backup As Color = Button4.BackColor

        Cursor.Current = Cursors.WaitCursor
        Button4.BackColor = Color.Black
        Button4.Refresh()

        Try
            If Button4.Text <> "" Then
                Dim msg As String = Chr(2) & "K;" & 3 & Chr(3)
                If sock.Connected Then
                    sock.Send(msg)
                Else
                    lblTilkobling.Text = "Koblet Fra"
                    lblTilkobling.BackColor = Color.Red
                End If
            End If
        Catch ex As Exception
        End Try

        Button4.BackColor = backup
        Button4.Refresh()
        Cursor.Current = Cursors.Default

    End Sub

    Private Sub Button5_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button5.Click
        ' Same as Button1_Click but sends index 4.
        Dim backup As Color = Button5.BackColor

        Cursor.Current = Cursors.WaitCursor
        Button5.BackColor = Color.Black
        Button5.Refresh()

        Try
            If Button5.Text <> "" Then
                Dim msg As String = Chr(2) & "K;" & 4 & Chr(3)
                If sock.Connected Then
                    sock.Send(msg)
                Else
                    lblTilkobling.Text = "Koblet Fra"
                    lblTilkobling.BackColor = Color.Red
                End If
            End If
        Catch ex As Exception
        End Try

        Button5.BackColor = backup
        Button5.Refresh()

        Cursor.Current = Cursors.Default


    End Sub

    Private Sub picTermVindu_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles picTermVindu.MouseDown
        Dim i As Integer
        Dim Linje As Double
        ' Finds the first row boundary at or below the tap and reports the row before it. With a
        ' form 240 wide, y 20 first meets 32 at i = 2, giving row 1; y 0 gives row -1.
        For i = 0 To DictLinjer.Count - 1
            Linje = DictLinjer.Item(i)
            If Linje >= e.Y Then
                Linje = i - 1
                Exit For
            End If
        Next


        Dim kol As Double
        ' Columns work the same way: x 100 first meets 104 at i = 13, giving column 12.
        For i = 0 To dictKar.Count - 1
            kol = dictKar.Item(i)
            If kol >= e.X Then
                kol = i - 1
                Exit For
            End If
        Next
        ' When no boundary is reached, the loop ends with i = 28, so the tap counts as the last
        ' column, 27.
        If i = dictKar.Count Then kol = i - 1

        ' Sent as "Z;column;row" whenever a socket object exists, connected or not.
        Dim strMsg As String = Chr(2) & "Z;" & kol & ";" & Linje & Chr(3)
        If Not sock Is Nothing Then
            sock.Send(strMsg)
        End If

    End Sub

    Private Sub picTermVindu_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picTermVindu.Paint
        On Error Resume Next
        ' Drawn in this order, so text sits over rectangles and lines over both. Resume Next keeps
        ' a failing queue from stopping the others.
        If firkant.Count > 0 Then firkant.TegnFirkant(e.Graphics)
        If tekst.Count > 0 Then tekst.SkrivTekstTilSkjerm(e.Graphics)
        If Linje.Count > 0 Then Linje.TegnLinje(e.Graphics)

    End Sub

   
    Private Sub bcr_BarcodeRead(ByVal sender As System.Object, ByVal bre As Intermec.DataCollection.BarcodeReadEventArgs)
        Dim msgtoSend As String
        Try
            ' Scans of one character or fewer are ignored.
            If bre.strDataBuffer.Length > 1 Then
                msgtoSend = bre.strDataBuffer
                If pnlInput.Visible Then
                    ' A leading "]" marks a three-character symbology prefix, which is removed
                    ' before the text fills the prompt. The scan fills the field but does not
                    ' submit it.
                    If msgtoSend.StartsWith("]") Then
                        msgtoSend = msgtoSend.Substring(3)
                    End If
                    txtInput.Text = msgtoSend

                Else
                    ' With no prompt open, the full scan is sent as "S;0;data".
                    msgtoSend = Chr(2) & "S;" & 0 & ";" & msgtoSend & Chr(3)
                    sock.Send(msgtoSend)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Matches sock_ReceivedSDdata so BeginInvoke can call it back on the form's thread.
    ''' </summary>
    Public Delegate Sub MotattDataEventHandler(ByVal obj As Object, ByVal e As DataReceivedEventArgs)

    Public Delegate Sub UpdateTextCallback()
    Public Delegate Sub VisControls()

    Private Sub timerStatus_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles timerStatus.Tick
        ' Fetch the SSID and display this
        Dim strSSID As String
        Dim strMAC As String
        Dim nLinkSpeed As UInt16
        Dim sb As New StringBuilder(64)

        ' SSID, MAC and IP each have their own Try. An exception in any of them stops the timer,
        ' so the error is shown only once.
        Try
            If Intermec80211API.ERROR_SUCCESS = Intermec80211API.GetSSID(sb) Then
                strSSID = sb.ToString()
                lblSSID.Text = strSSID
                lblSSID.BackColor = Color.Lime
                ' Also fetch the Link Speed
                If Intermec80211API.ERROR_SUCCESS = Intermec80211API.GetLinkSpeed(nLinkSpeed) Then
                    lblSpeed.Text = nLinkSpeed.ToString() + "Mbps"
                    lblSpeed.BackColor = Color.Lime
                Else
                    lblSpeed.Text = "-"
                    lblSpeed.BackColor = Color.Red
                End If
            Else ' GetSSID failed. We are not connected.
                lblSSID.Text = "Ikke tilkoblet"
                lblSSID.BackColor = Color.Red
                lblSpeed.Text = "-"
                lblSpeed.BackColor = Color.Red
            End If
        Catch ehSSID As Exception
            timerStatus.Enabled = False
            MessageBox.Show(ehSSID.Message, "Hent SSID")
        End Try

        Try
            If Intermec80211API.ERROR_SUCCESS = Intermec80211API.GetMac(sb) Then
                strMAC = sb.ToString()
                lblMAC.Text = strMAC
                lblMAC.BackColor = Color.Lime
            Else ' GetMac failed
                lblMAC.Text = ""
                lblMAC.BackColor = Color.Red
            End If

        Catch ex As Exception
            timerStatus.Enabled = False
            MessageBox.Show(ex.Message, "Hent MAC")
        End Try

        Try
            If Intermec80211API.ERROR_SUCCESS = Intermec80211API.GetRadioIpAddress(sb) Then
                lblIPinfo.Text = sb.ToString().Trim()
                ' A result containing "Disabled" anywhere after its first character turns off
                ' btnRenewIP.
                If sb.ToString().IndexOf("Disabled") > 0 Then
                    btnRenewIP.Enabled = False
                Else
                    btnRenewIP.Enabled = True
                End If

                lblIPinfo.BackColor = Color.Lime

                Dim strHostName As String
                Dim sysHE As IPHostEntry
                Dim strIPAdress As String
                ' Get Host name, to get the IP address
                strHostName = System.Net.Dns.GetHostName()
                sysHE = System.Net.Dns.GetHostEntry(strHostName)
                ' Shows the first address the DNS lookup of the device's own host name returns.
                strIPAdress = sysHE.AddressList.GetValue(0).ToString()
                lblIP.Text = strIPAdress
                lblIP.BackColor = Color.Lime
            Else ' GetRadioIpAddress failed
                lblIPinfo.Text = "-"
                lblIPinfo.BackColor = Color.Red
                lblIP.BackColor = Color.Red
            End If

        Catch ex As Exception
            timerStatus.Enabled = False
            MessageBox.Show(ex.Message, "Hent IP")
        End Try

    End Sub

    Private Sub btnRenewIP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRenewIP.Click
        Intermec80211API.RenewDHCP()
        ' The yellow label stays until the next status tick overwrites it.
        lblIPinfo.Text = "Fornyer IP adresse..."
        lblIPinfo.BackColor = Color.Yellow
    End Sub

    Private Sub txtIP_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtIP.TextChanged
        If CheckIfStringIsIPadress(txtIP.Text.Trim()) Then
            txtIP.BackColor = Color.Lime
        Else
            txtIP.BackColor = Color.Red
        End If
    End Sub

    Private Sub txtInput_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInput.KeyUp

        If e.KeyCode = Keys.Enter Then
            ' Enter in the prompt answers OK, the same as the button.
            btnOK_Click(Me, e)
        End If
    End Sub

    Private Sub picTermVindu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles picTermVindu.Click

    End Sub

    Private Sub txtPort_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtPort.TextChanged

    End Sub

    Private Sub txtXinputBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtXinputBox.KeyPress

    End Sub

    Private Sub txtXinputBox_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtXinputBox.KeyUp
        ' Enter sends "X;text". The box is emptied even when the send fails, but it stays visible
        ' until a send succeeds.
        If e.KeyCode = Keys.Enter Then
            Dim val As String = txtXinputBox.Text.Trim()
            Dim send As String = Chr(2) + "X;" + val + Chr(3)
            If sock IsNot Nothing AndAlso sock.Connected Then
                sock.Send(send)
                txtXinputBox.Text = ""
                pnlTekstboks.Visible = False
            Else
                lblTilkobling.Text = "Koblet Fra"
                lblTilkobling.BackColor = Color.Red
            End If
            txtXinputBox.Text = ""
        End If
    End Sub

End Class
