' Keeps one TCP client connection to a fixed address and port, shows its state on a Label and
' raises events for connect, disconnect and received text. Connect either tears down a live
' connection or starts an asynchronous connect on a new nonblocking socket. OnConnect then starts
' the receive loop, and OnReceivedData starts the next receive after each read until a zero-byte
' or failed read ends it. Label changes always set m_tekst and m_color first and then call
' UpdateText through m_Label.Invoke.
Imports System.Net.Sockets

Imports System.Net
Imports System.Text

Public Class SDsocket

#Region "Declarations"

    Private m_Socket As Socket
    Private m_Port As Integer
    Private m_IPAddress As IPAddress
    Private m_tekst As String
    Private m_color As Color
    Private m_Label As Label

    Private m_buffer As Byte()
    Private m_Connected As Boolean
    ''' <summary>
    ''' Holds single received bytes until the next longer read is delivered, and is emptied after
    ''' that delivery.
    ''' </summary>
    Private m_callback As String
    Private m_triggered As Boolean

#End Region

#Region "Events"

    Event ReceivedSDdata(ByVal obj As Object, ByVal e As DataReceivedEventArgs)
    Event OnConnected(ByVal obj As Object)
    Event OnDisConnected(ByVal obj As Object)

#End Region

#Region "Konstruktør"

    Public Sub New(ByVal IP As String, ByVal Port As Integer, ByVal lbl As Label)
        Try
            m_IPAddress = IPAddress.Parse(IP)
            m_Port = Port
            m_Label = lbl
            m_Socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

            ' Counts only instances whose address parsed and whose socket was created, because an
            ' exception before this line skips the increment.
            m_Antallsck += 1

        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Metoder"

    Public Sub Connect()
        Try
            ' On a connected socket, Connect acts as a disconnect; a second call then starts a
            ' fresh connection.
            If m_Socket Is Nothing = False And m_Socket.Connected = True Then
                m_Socket.Shutdown(SocketShutdown.Both)
                Threading.Thread.Sleep(10)
                m_Socket.Close()
                m_Connected = False

            Else
                If m_Socket IsNot Nothing Then m_Socket.Close()
                ' A closed socket cannot be reopened, so each connect attempt uses a new Socket.
                m_Socket = New Socket(AddressFamily.InterNetwork, SocketType.Stream, ProtocolType.Tcp)

                Dim iep As New IPEndPoint(m_IPAddress, m_Port)
                m_Socket.Blocking = False
                Dim ac As New AsyncCallback(AddressOf OnConnect)

                ' The socket itself is passed as state, so OnConnect and the receive callbacks
                ' work on the socket they were started with, even if m_Socket is replaced later.
                m_Socket.BeginConnect(iep, ac, m_Socket)
                m_Label.Invoke(New HovedForm.UpdateTextCallback(AddressOf UpdateText))
            End If

        Catch ex As Exception
        End Try

    End Sub

    Public Sub Send(ByVal cmd As String)
        Dim sendSocket As Socket
        sendSocket = m_Socket
        Try
            Dim msg As Byte() = Encoding.ASCII.GetBytes(cmd)
            ' Blocking is switched on so Send does not fail with WouldBlock on the nonblocking
            ' socket, and switched back afterwards. ASCII encoding sends any non-ASCII character
            ' as "?".
            sendSocket.Blocking = True
            sendSocket.Send(msg, 0, msg.Length, SocketFlags.None)

            sendSocket.Blocking = False
        Catch ex As Exception
            Dim se As String = ex.Message
        End Try
    End Sub

    ''' <summary>
    ''' The socket is closed even when Shutdown fails, as it does on a socket that is not connected.
    ''' </summary>
    Public Sub Close()
        Try
            Dim s As Socket = m_Socket
            Try
                s.Shutdown(SocketShutdown.Both)
            Catch ex As SocketException
            End Try
            s.Close()
            m_tekst = "Koblet Fra"
            m_color = Color.Red
            m_Label.Invoke(New HovedForm.UpdateTextCallback(AddressOf UpdateText))

        Catch ex As Exception
            'Forventes pga shutdown.... 
        End Try
    End Sub

    Public Sub OnMessageMotatt(ByVal e As DataReceivedEventArgs)
        Try
            m_triggered = True
            RaiseEvent ReceivedSDdata(Me, e)

        Catch ex As Exception

        End Try

    End Sub

    Private Sub EnableReceiveCallback(ByVal sck As Socket)
        Try
            Dim callback As New AsyncCallback(AddressOf OnReceivedData)
            ' ReDim takes an upper bound, so the buffer holds Available + 1 bytes. With nothing
            ' pending (Available 0) it holds 1 byte, which is where single-byte reads come from;
            ' with 9 bytes pending it holds 10.
            ReDim m_buffer(sck.Available)
            sck.BeginReceive(m_buffer, 0, m_buffer.Length, SocketFlags.None, callback, sck)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub OnReceivedData(ByVal ar As IAsyncResult)
        Dim iAntall As Integer
        Dim sck As Socket = DirectCast(ar.AsyncState, Socket)
        Try
            iAntall = sck.EndReceive(ar)
        Catch ex As Exception
            iAntall = 0
        End Try

        ' A read of exactly 1 byte is never delivered alone. It is added to m_callback and put in
        ' front of the next longer read, so "A", "B" and "CD" are delivered as "ABCD". Zero
        ' bytes or a failed EndReceive counts as a disconnect, and no further receive is started.
        If iAntall > 1 Then 'Melding 
            m_Connected = True

            m_tekst = "Tilkoblet"
            m_color = Color.Lime
            m_Label.Invoke(New HovedForm.UpdateTextCallback(AddressOf UpdateText))

            ' Received bytes are decoded with the system default encoding, while Send encodes with
            ' ASCII.
            Dim msg As String = Encoding.Default.GetString(m_buffer, 0, iAntall)

            LoggDebug(m_callback + msg)

            m_triggered = False

            OnMessageMotatt(New DataReceivedEventArgs(m_callback & msg))
            m_callback = ""


            EnableReceiveCallback(sck)
        ElseIf iAntall = 1 Then 'Callback : 
            m_callback &= Chr(m_buffer(0))
            LoggDebug(m_callback)


            EnableReceiveCallback(sck)
        Else
            m_Connected = False
            LoggDebug("Frakoblet (0 byte mottatt)")
            RaiseEvent OnDisConnected(Me)

            Try
                ' Shutdown can fail on a connection that has already dropped; the error is ignored
                ' so that the label still turns red.
                sck.Shutdown(SocketShutdown.Both)
            Catch ex As Exception

            End Try

            m_tekst = "Koblet Fra"
            m_color = Color.Red
            m_Label.Invoke(New HovedForm.UpdateTextCallback(AddressOf UpdateText))
        End If
    End Sub


    Private Sub OnConnect(ByVal ar As IAsyncResult)
        Dim sck As Socket = DirectCast(ar.AsyncState, Socket)
        Try
            If sck.Connected Then
                ' Receiving is started before OnConnected is raised, so the receive loop is
                ' already running when handlers react.
                EnableReceiveCallback(sck)
                RaiseEvent OnConnected(Me)

            Else
                m_tekst = "Ikke kontakt"
                m_color = Color.Red
                m_Label.Invoke(New HovedForm.UpdateTextCallback(AddressOf UpdateText))
                RaiseEvent OnDisConnected(Me)
            End If
        Catch ex As Exception
            RaiseEvent OnDisConnected(Me)

        End Try

    End Sub
    ''' <summary>
    ''' Runs on the Label's thread through Invoke, and shows whatever m_tekst and m_color hold at
    ''' that moment.
    ''' </summary>
    Private Sub UpdateText()
        m_Label.Text = m_tekst
        m_Label.BackColor = m_color
    End Sub

#End Region

#Region "Egenskaper"


    Public ReadOnly Property Connected() As Boolean
        Get
            ' Reads the live socket state rather than m_Connected.
            Return m_Socket.Connected

        End Get
    End Property

    Private Shared m_Antallsck As Integer
    Public Shared ReadOnly Property AntallSock() As Integer
        Get
            Return m_Antallsck
        End Get
    End Property

#End Region

End Class
