' Stand-in for the application server that drives the terminal. It listens on 127.0.0.1 at the port
' given, takes one terminal at a time, prints each frame it receives without Chr(2)/Chr(3) on a line
' of its own, sends each line typed on standard input as one frame, and answers SYN with SYN.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Server
    Private terminal As Socket

    Sub Main(ByVal args() As String)
        Dim lytter As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        lytter.Start()
        Dim tastatur As New Thread(AddressOf LesTastatur)
        tastatur.IsBackground = True
        tastatur.Start()
        Do
            terminal = lytter.AcceptSocket()
            Dim mottatt As String = ""
            Dim data(1023) As Byte
            Dim antall As Integer = Motta(data)
            Do While antall > 0
                mottatt &= Encoding.Default.GetString(data, 0, antall)
                Dim slutt As Integer = mottatt.IndexOf(Chr(3))
                Do While slutt >= 0
                    Dim ramme As String = mottatt.Substring(0, slutt).TrimStart(Chr(2))
                    mottatt = mottatt.Substring(slutt + 1)
                    Console.WriteLine(ramme)
                    If ramme = "SYN" Then Send("SYN")
                    slutt = mottatt.IndexOf(Chr(3))
                Loop
                antall = Motta(data)
            Loop
            terminal.Close()
        Loop
    End Sub

    Private Function Motta(ByVal data() As Byte) As Integer
        Try
            Return terminal.Receive(data)
        Catch ex As SocketException
            Return 0
        End Try
    End Function

    Private Sub Send(ByVal ramme As String)
        Try
            terminal.Send(Encoding.Default.GetBytes(Chr(2) & ramme & Chr(3)))
        Catch ex As Exception
            Console.WriteLine("# " & ex.Message)
        End Try
    End Sub

    Private Sub LesTastatur()
        Dim linje As String = Console.ReadLine()
        Do While linje IsNot Nothing
            If terminal IsNot Nothing Then Send(linje)
            linje = Console.ReadLine()
        Loop
    End Sub
End Module
