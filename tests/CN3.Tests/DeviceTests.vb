Imports System.IO
Imports System.Net.NetworkInformation
Imports System.Net.Sockets

''' <summary>
''' The jobs that call the handheld's DLLs (their stand-ins in stubs/native), through HovedForm or
''' the class it uses. Only 127.0.0.1 is pinged; the broadcast address is refused before it is sent.
''' </summary>
<Collection("Terminal")>
Public Class DeviceTests
    ''' <summary>
    ''' A single Terminal is shared by every class in the "Terminal" collection, so these tests run
    ''' one at a time against the same form and the same link.
    ''' </summary>
    Private ReadOnly t As Terminal

    Public Sub New(ByVal t As Terminal)
        Me.t = t
        ' Drains frames that earlier tests left in Mottatt, so that the later Vent calls here only
        ' see frames this test causes.
        t.Toem()
    End Sub

    <Fact>
    Public Sub Ping_LoopbackAnswers()
        Dim ping As New PingIP
        Dim svar As String = Nothing
        ' ConvertIPtoLong puts the first octet in the lowest byte: 127 + 0*256 + 0*65536 +
        ' 1*16777216 = &H100007F. The reply's Address is compared with that value below.
        Assert.Equal(0, ping.Ping("127.0.0.1", svar))
        Assert.Equal("Success", svar)
        ' The reply came from 127.0.0.1 and echoed the 32 bytes sent.
        Assert.Equal(&H100007F, ping.pIPe.Address)
        Assert.Equal(32S, ping.pIPe.DataSize)
        Assert.NotNull(t.FoersteHead)
        ' Each ping closes its handle, so no raw socket is left open.
        Dim raa As Integer = File.ReadAllLines("/proc/net/raw").Length
        ' Each line of /proc/net/raw lists an open raw socket, so ten pings that kept their
        ' handles would add about ten lines. The range of one either way allows for some other raw
        ' socket opening or closing meanwhile.
        For i As Integer = 1 To 10
            ping.Ping("127.0.0.1", svar)
        Next
        Assert.InRange(File.ReadAllLines("/proc/net/raw").Length, raa - 1, raa + 1)
        ' An echo that cannot go out (broadcast, never sent) fails, not the earlier reply.
        Assert.NotEqual(0, ping.Ping("255.255.255.255", svar))
        ' Ping sets the status to 11050 before it sends, and DescribeResponse turns 11050 into
        ' this text. A 0 here would mean the loop-back reply's status was still in place.
        Assert.Equal("General failure", svar)
    End Sub

    <Fact>
    Public Sub KlokkeAndDato_SetTheTerminalsClock()
        t.Send("KLOKKE;09:30:15")
        t.Send("DATO;24.06.2031")
        Dim st As New Time.SYSTEMTIME
        ' The test waits until the sent year shows. It then expects the clock two hours behind the
        ' sent time, so 09:30 reads as 07:30, with seconds from 15 to 25 to allow for the delay
        ' before reading.
        Assert.True(t.VentTil(Function()
                                  Time.GetSystemTime(st)
                                  Return st.wYear = 2031
                              End Function))
        Assert.Equal({2031, 6, 24, 7, 30}, {st.wYear, st.wMonth, st.wDay, st.wHour, st.wMinute})
        Assert.InRange(st.wSecond, 15S, 25S)
        ' An hour before two wraps to the evening before.
        t.Send("KLOKKE;01:30:15")
        ' Only the hour is checked, since 01 less two hours gives 23.
        Assert.True(t.VentTil(Function()
                                  Time.GetSystemTime(st)
                                  Return st.wHour = 23
                              End Function))
    End Sub

    <Fact>
    Public Sub StatusView_ShowsThisMachinesInterface_RenewIpUntilNextTick()
        Dim f As HovedForm = t.Skjema
        t.PaaSkjema(Sub() f.btnStatus.PerformClick())
        ' lblSSID is expected to hold the name of a real interface on this machine. The test looks
        ' that name up to get the MAC, IPv4 address and speed to compare with.
        Assert.True(t.VentTil(Function() f.StatusPanel.Visible And f.lblSSID.Text <> ""))
        Dim navn As String = t.PaaSkjema(Function() f.lblSSID.Text)
        Dim kort As NetworkInterface = NetworkInterface.GetAllNetworkInterfaces().First(Function(n) n.Name = navn)
        Assert.NotEqual(NetworkInterfaceType.Loopback, kort.NetworkInterfaceType)
        Dim ip As String = kort.GetIPProperties().UnicastAddresses.First(Function(a) a.Address.AddressFamily = AddressFamily.InterNetwork).Address.ToString()
        Dim fart As Integer = 0
        ' TryParse leaves fart at 0 when the text does not parse, and a speed file reading -1 also
        ' fails fart > 0. Both cases expect "-" on red.
        Integer.TryParse(File.ReadAllText("/sys/class/net/" & navn & "/speed").Trim(), fart)

        t.PaaSkjema(Sub()
                        Assert.Equal(File.ReadAllText("/sys/class/net/" & navn & "/address").Trim(), f.lblMAC.Text)
                        Assert.Equal(ip, f.lblIPinfo.Text)
                        Assert.Equal({Color.Lime, Color.Lime, Color.Lime}, {f.lblSSID.BackColor, f.lblMAC.BackColor, f.lblIPinfo.BackColor})
                        If fart > 0 Then
                            Assert.Equal(fart & "Mbps", f.lblSpeed.Text)
                            Assert.Equal(Color.Lime, f.lblSpeed.BackColor)
                        Else
                            Assert.Equal("-", f.lblSpeed.Text)
                            Assert.Equal(Color.Red, f.lblSpeed.BackColor)
                        End If
                        ' The waiting text must show at once. The wait below expects the address
                        ' back while the status timer is still enabled.
                        f.btnRenewIP.PerformClick()
                        Assert.Equal("Fornyer IP adresse...", f.lblIPinfo.Text)
                    End Sub)
        Assert.True(t.VentTil(Function() f.lblIPinfo.Text = ip))
        Assert.True(t.PaaSkjema(Function() f.timerStatus.Enabled))
        t.PaaSkjema(Sub() f.btnHoved.PerformClick())
    End Sub

    <Fact>
    Public Sub Lyd_PlaysAFileThatIsThere()
        ' The file holds only the RIFF and WAVE tags around four zero bytes. The test checks that
        ' a file that exists plays and that a missing name returns False.
        File.WriteAllBytes("pip.wav", Text.Encoding.ASCII.GetBytes("RIFF" & New String(Chr(0), 4) & "WAVE"))
        Assert.True(Lyd.SpillAv.sndPlaySound("pip.wav", 0))
        Assert.False(Lyd.SpillAv.sndPlaySound("mangler.wav", 0))
    End Sub

End Class
