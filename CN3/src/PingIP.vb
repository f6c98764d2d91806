' Sends one ICMP echo request through icmp.dll and reports the result as a status code, a text and
' a round-trip time. Ping turns the dotted address into an unsigned integer with ConvertIPtoLong,
' opens an ICMP handle, sends the request with TTL 255 and closes the handle again. It then stores
' the round-trip time in SvarTid and maps the status through DescribeResponse. The public pIPo and
' pIPe structures are reused by every call and keep the values of the last one.
Imports System.Runtime.InteropServices

Public Class PingIP

#Region "Enumeraciones"
    ''' <summary>
    ''' Sequential layout keeps the fields in declared order, so IcmpSendEcho finds TTL, Tos, Flags
    ''' and OptionSize where it expects them, and OptionsData is marshalled inline as a fixed
    ''' 128-character buffer.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure IP_OPTION_INFORMATION
        Public TTL As Byte                                       'Time To Live (used for traceroute)
        Public Tos As Byte                                    'Type Of Service (usually 0)
        Public Flags As Byte                                  'IP header flags (usually 0)
        Public OptionSize As Integer                       'Size of options data (usually 0, max 40)
        <MarshalAsAttribute(UnmanagedType.ByValTStr, SizeConst:=128), VBFixedString(128)> Public OptionsData As String
    End Structure

    ''' <summary>
    ''' Filled by reference by IcmpSendEcho; Ping reads only Status and RoundTripTime from it.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Public Structure IP_ECHO_REPLY
        Public Address As Integer                            'source address
        Public Status As Integer                              'IP_STATUS (contains error code)
        Public RoundTripTime As Integer                   'RTT in milliseconds
        Public DataSize As Short                             'reply IP_PACKET size
        Public Reserved As Short                                'unknown
        Public data As Integer                                'reply data buffer
        Public Options As IP_OPTION_INFORMATION 'reply options
    End Structure
#End Region

#Region "Variables"
    Private sSvarTid As String
    Public pIPo As IP_OPTION_INFORMATION
    Public pIPe As IP_ECHO_REPLY
#End Region

#Region "Declaration of Function Libraries"
    ' Winsock functions
    Declare Function IcmpCreateFile Lib "icmp.dll" Alias "IcmpCreateFile" () As Integer
    Declare Function IcmpCloseHandle Lib "icmp.dll" (ByVal IcmpHandle As Integer) As Boolean
    Declare Function IcmpSendEcho Lib "ICMP" (ByVal IcmpHandle As Integer, ByVal DestAddress As UInteger, ByVal RequestData As String, ByVal requestSize As Short, ByRef RequestOptns As IP_OPTION_INFORMATION, ByRef ReplyBuffer As IP_ECHO_REPLY, ByVal ReplySize As Integer, ByVal timeout As Integer) As Boolean
#End Region

#Region "Encapsulation"
    Public Property SvarTid() As String
        Get
            Return sSvarTid
        End Get
        Set(ByVal Value As String)
            sSvarTid = Value
        End Set
    End Property
#End Region

#Region "Funktioner"
    Public Function Ping(ByVal IP As String, ByRef Response As String) As Integer
        On Error Resume Next
        ' The echo payload is 32 spaces, and its length is passed as requestSize.
        Dim sDataToSend As String = Space(32)
        Dim iHandle As Integer
        Dim lAddress As UInteger
        lAddress = ConvertIPtoLong(IP)
        iHandle = IcmpCreateFile()
        pIPo.TTL = 255
        ' Passed as IcmpSendEcho's timeout, the number of milliseconds to wait for an answer.
        Dim timeout As Short = 2700
        ' A reply is only read when the echo answers; else this general failure stands.
        pIPe = New IP_ECHO_REPLY
        pIPe.Status = 11050
        'This sends the packet to the IP address
        IcmpSendEcho(iHandle, lAddress, sDataToSend, CShort(Len(sDataToSend)), pIPo, pIPe, Len(pIPe) + 8, timeout)
        IcmpCloseHandle(iHandle)

        ' When the call leaves the reply untouched, the result is status 11050, "General failure"
        ' and a round-trip time of "0".
        SvarTid = pIPe.RoundTripTime.ToString
        Response = DescribeResponse(pIPe.Status)
        Return pIPe.Status
    End Function
    ' 192.168.1.100 = 192+(168*256)+(1*65536)+(100*16777216)
    Private Function ConvertIPtoLong(ByVal strIP As String) As UInteger
        Try
            Dim format() As String
            format = Split(strIP, ".")
            Return CUInt(format(3) * 16777216 + format(2) * 65536 + format(1) * 256 + format(0))
        Catch ex As Exception
            ConvertIPtoLong("0.0.0.0")
        End Try
    End Function

    ''' <summary>
    ''' Status 0 is success and 11001 to 11022 each have a fixed text. 11050 is the preset that Ping
    ''' uses when no reply is read, and any other value gives "Unknown failure". code is only read,
    ''' never changed.
    ''' </summary>
    Public Function DescribeResponse(ByRef code As Integer) As String
        Dim sResponse As String
        Select Case code
            Case 0
                sResponse = "Success"
            Case 11001
                sResponse = "Buffer to small"
            Case 11002
                sResponse = "Dest network to reachable"
            Case 11003
                sResponse = "Dest Host not reachable"
            Case 11004
                sResponse = "Dest Protocol not reachable"
            Case 11005
                sResponse = "Dest Port not reachable"
            Case 11006
                sResponse = "No resources available"
            Case 11007
                sResponse = "Bad Option"
            Case 11008
                sResponse = "Hardware Error"
            Case 11009
                sResponse = "Packet Too Big"
            Case 11010
                sResponse = "Timeout"
            Case 11011
                sResponse = "Bad Request"
            Case 11012
                sResponse = "Bad Route"
            Case 11013
                sResponse = "TTL Exprd in Transit"
            Case 11014
                sResponse = "TTL Exprd Reassemb"
            Case 11015
                sResponse = "Parameter problem"
            Case 11016
                sResponse = "Source Quench"
            Case 11017
                sResponse = "Option Too Big"
            Case 11018
                sResponse = "Bad destination"
            Case 11019
                sResponse = "Address Deleted"
            Case 11020
                sResponse = "Spec MTU Change"
            Case 11021
                sResponse = "MTU Change"
            Case 11022
                sResponse = "Unload"
            Case 11050
                sResponse = "General failure"
            Case Else
                sResponse = "Unknown failure"
        End Select
        Return sResponse
    End Function
#End Region

End Class
