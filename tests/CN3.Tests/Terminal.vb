Imports System.Collections.Concurrent
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Reflection
Imports System.Text
Imports System.Threading

''' <summary>
''' The terminal as the program starts it, HovedForm.Main on a thread of its own, pointed by
''' oppsett.txt at a TcpListener on 127.0.0.1 that plays the application server. Every frame the
''' terminal sends lands in Mottatt; "(frakoblet)" marks a closed link.
''' </summary>
Public Class Terminal
    Implements IDisposable

    ''' <summary>
    ''' Written to oppsett.txt, and expected back in every HEAD frame.
    ''' </summary>
    Public Const Identitet As String = "TEST01"
    ''' <summary>
    ''' The listener is bound to port 0, so it takes a free port, which is read back here.
    ''' </summary>
    Public ReadOnly Port As Integer
    Public ReadOnly Skanner As New SkannerInndata
    ''' <summary>
    ''' Reader threads add frames while test threads take them, and BlockingCollection lets both
    ''' sides run at once.
    ''' </summary>
    Public ReadOnly Mottatt As New BlockingCollection(Of String)
    Public ReadOnly FoersteHead As String
    Public ReadOnly Skjema As HovedForm
    ''' <summary>
    ''' Read on each reader thread when a SYN arrives. Tests set it to False to let the link go
    ''' silent.
    ''' </summary>
    Public SvarSyn As Boolean = True
    Private ReadOnly lytter As New TcpListener(IPAddress.Loopback, 0)
    ''' <summary>
    ''' The latest accepted socket. Send and KobleFra always use it, so after a reconnect, frames go
    ''' to the new link.
    ''' </summary>
    Private klient As Socket

    Public Sub New()
        lytter.Start()
        Port = CType(lytter.LocalEndpoint, IPEndPoint).Port
        Dim mappe As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(mappe)
        ' Each run works in a fresh temporary folder, so oppsett.txt and any files the tests write
        ' start out empty.
        Directory.SetCurrentDirectory(mappe)
        File.WriteAllLines("oppsett.txt", {"127.0.0.1", Port.ToString(), Identitet})
        ' Set before HovedForm.Main starts, so the scanner's reader takes Skanner's lines instead
        ' of the real console.
        Console.SetIn(Skanner)

        Start(AddressOf HovedForm.Main)
        Start(AddressOf GodtaTerminaler)
        FoersteHead = Vent("HEAD;", 20000)
        ' The form is looked up only after the first HEAD arrives, and the first open form is
        ' taken as the HovedForm.
        Skjema = CType(Application.OpenForms(0), HovedForm)
    End Sub

    Private Shared Sub Start(ByVal jobb As ThreadStart)
        Dim traad As New Thread(jobb)
        ' Background threads do not keep the test process alive once the tests end.
        traad.IsBackground = True
        traad.Start()
    End Sub

    Private Sub GodtaTerminaler()
        Try
            ' Keeps accepting so that every reconnect gets a reader thread of its own.
            Do
                Dim sck As Socket = lytter.AcceptSocket()
                klient = sck
                Start(Sub() LesRammer(sck))
            Loop
        Catch ex As SocketException
            ' The listener was stopped.
        End Try
    End Sub

    Private Sub LesRammer(ByVal sck As Socket)
        Dim data(1023) As Byte
        Dim rest As String = ""
        Dim antall As Integer
        Do
            Try
                antall = sck.Receive(data)
            Catch ex As SocketException
                antall = 0
            End Try
            ' Receive returns 0 when the peer closes, and a reset raises a SocketException, which
            ' is turned into 0. Either way the loop ends and "(frakoblet)" is added.
            If antall = 0 Then Exit Do
            ' Bytes collect in rest until a Chr(3) closes a frame. Substring(1, slutt - 1) drops
            ' the leading Chr(2): for Chr(2) & "SYN" & Chr(3), slutt is 4 and the frame is "SYN".
            rest &= Encoding.ASCII.GetString(data, 0, antall)
            Dim slutt As Integer = rest.IndexOf(Chr(3))
            Do While slutt >= 0
                Dim ramme As String = rest.Substring(1, slutt - 1)
                rest = rest.Substring(slutt + 1)
                If ramme = "SYN" And SvarSyn Then Send("SYN")
                Mottatt.Add(ramme)
                slutt = rest.IndexOf(Chr(3))
            Loop
        Loop
        Mottatt.Add("(frakoblet)")
    End Sub

    ''' <summary>Sends text to the terminal as it is, frame marks included.</summary>
    Public Sub SendRaa(ByVal tekst As String)
        klient.Send(Encoding.ASCII.GetBytes(tekst))
    End Sub

    Public Sub Send(ByVal ramme As String)
        SendRaa(Chr(2) & ramme & Chr(3))
    End Sub

    Public Sub KobleFra()
        klient.Shutdown(SocketShutdown.Both)
    End Sub

    ''' <summary>The next frame that starts with start, skipping others; Nothing after ms.</summary>
    Public Function Vent(ByVal start As String, Optional ByVal ms As Integer = 3000) As String
        Dim frist As Date = Date.Now.AddMilliseconds(ms)
        Dim ramme As String = Nothing
        ' The time left is worked out again for each take and floored at 0, so TryTake never gets
        ' a negative timeout. Frames that don't match are dropped.
        Do While Mottatt.TryTake(ramme, CInt(Math.Max(0, (frist - Date.Now).TotalMilliseconds)))
            If ramme.StartsWith(start) Then Return ramme
        Loop
        Return Nothing
    End Function

    ''' <summary>Frames other than SYN that arrive within ms.</summary>
    Public Function Andre(ByVal ms As Integer) As List(Of String)
        Dim frist As Date = Date.Now.AddMilliseconds(ms)
        Dim ramme As String = Nothing
        Dim liste As New List(Of String)
        Do While Mottatt.TryTake(ramme, CInt(Math.Max(0, (frist - Date.Now).TotalMilliseconds)))
            If ramme <> "SYN" Then liste.Add(ramme)
        Loop
        Return liste
    End Function

    Public Sub Toem()
        Dim ramme As String = Nothing
        Do While Mottatt.TryTake(ramme)
        Loop
    End Sub

    ''' <summary>Runs f on the form's thread; a thread held by a dialog fails the test.</summary>
    Public Function PaaSkjema(Of T)(ByVal f As Func(Of T)) As T
        ' When called from the form thread, f runs directly, which lets PaaSkjema calls nest. From
        ' other threads it waits up to 5 seconds for the form's message loop.
        If Not Skjema.InvokeRequired Then Return f()
        Dim svar As IAsyncResult = Skjema.BeginInvoke(f)
        If Not svar.AsyncWaitHandle.WaitOne(5000) Then Throw New TimeoutException("The form's thread does not answer")
        Return CType(Skjema.EndInvoke(svar), T)
    End Function

    Public Sub PaaSkjema(ByVal a As Action)
        PaaSkjema(Function()
                      a()
                      Return True
                  End Function)
    End Sub

    Public Function VentTil(ByVal betingelse As Func(Of Boolean), Optional ByVal ms As Integer = 3000) As Boolean
        Dim frist As Date = Date.Now.AddMilliseconds(ms)
        ' Each check runs on the form thread and is repeated every 50 ms.
        Do Until PaaSkjema(betingelse)
            If Date.Now > frist Then Return False
            Thread.Sleep(50)
        Loop
        Return True
    End Function

    ''' <summary>Raises a control's protected On... method, as a key, tap or click does.</summary>
    Public Sub Hendelse(ByVal kontroll As Control, ByVal metode As String, ByVal e As EventArgs)
        ' GetMethod on Control finds protected handlers such as OnClick, and Invoke dispatches to
        ' any override the control has.
        Dim m As MethodInfo = GetType(Control).GetMethod(metode, BindingFlags.Instance Or BindingFlags.NonPublic)
        PaaSkjema(Sub() m.Invoke(kontroll, {e}))
    End Sub

    ''' <summary>What picTermVindu paints.</summary>
    Public Function Bilde() As Bitmap
        Return PaaSkjema(Function()
                             Dim pic As PictureBox = Skjema.picTermVindu
                             Dim bmp As New Bitmap(pic.Width, pic.Height)
                             ' DrawToBitmap runs on the form thread because it is called inside
                             ' PaaSkjema.
                             pic.DrawToBitmap(bmp, New Rectangle(0, 0, pic.Width, pic.Height))
                             Return bmp
                         End Function)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Stopping the listener makes AcceptSocket throw, which ends GodtaTerminaler.
        lytter.Stop()
    End Sub
End Class

''' <summary>Standard input for the scanner stand-in: each line added is one scan.</summary>
Public Class SkannerInndata
    Inherits TextReader
    Public ReadOnly Linjer As New BlockingCollection(Of String)

    Public Overrides Function ReadLine() As String
        ' Take blocks until a line is added and never returns Nothing, so the scanner's reading
        ' loop runs for the whole session.
        Return Linjer.Take()
    End Function
End Class

''' <summary>
''' xUnit builds one Terminal for every class in this collection, runs those classes one at a time,
''' and disposes the Terminal after the last one.
''' </summary>
<CollectionDefinition("Terminal")>
Public Class TerminalSamling
    Implements ICollectionFixture(Of Terminal)
End Class
