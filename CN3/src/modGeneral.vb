' Holds the settings and helpers shared by the main form. These include the connection settings
' read from oppsett.txt, tables that turn column and line numbers into screen positions, panel
' switching, IP validation and day-stamped log files. HentOppsett reads the IP, the port and the
' identity as the first three lines of the file, in that order; when the file is missing, the
' setup panel is shown instead. VisOppsett, VisStatus and VisHovedBilde each show one of three
' views, and only VisStatus turns timerStatus on.
Imports Intermec.DataCollection
Imports System.Reflection
Imports System.IO

Module modGeneral

#Region "Declarations"
    Public strIP As String
    Public Port As String
    Public Identity As String
    Public SessionId As Guid
    Public fs As FileStream

    ''' <summary>
    ''' Map a line number (Arr(4)) and a column number (Arr(3)) to a pixel Y and X, and
    ''' VisInputTekstBoks converts the Double values to Integer.
    ''' </summary>
    Public DictLinjer As New System.Collections.Generic.Dictionary(Of Integer, Double)
    Public dictKar As New System.Collections.Generic.Dictionary(Of Integer, Double)
#End Region

#Region "UI funksjonalitet"

    Public Sub HentOppsett()
        If (System.IO.File.Exists("oppsett.txt")) Then
            ' If the file has fewer than three lines, the missing values come back as Nothing and
            ' the matching text boxes keep their text. A read IP paints its box lime when valid
            ' and red when not.
            fs = New FileStream("oppsett.txt", FileMode.OpenOrCreate)
            Dim sr As StreamReader = New StreamReader(fs)
            strIP = sr.ReadLine()
            If (strIP IsNot Nothing) Then
                HovedForm.txtIP.Text = strIP

                If CheckIfStringIsIPadress(strIP) = True Then
                    HovedForm.txtIP.BackColor = Color.Lime
                Else
                    HovedForm.txtIP.BackColor = Color.Red
                End If
            End If
            Port = sr.ReadLine()
            If (Port IsNot Nothing) Then
                HovedForm.txtPort.Text = Port.ToString()
            End If
            Identity = sr.ReadLine()
            If (Identity IsNot Nothing) Then
                HovedForm.txtId.Text = Identity
            End If

            fs.Close()
            sr.Close()
        Else
            VisOppsett()
        End If
    End Sub


    Public Sub VisInputTekstBoks(ByVal Arr() As String)
        ' A key missing from either table makes that lookup fail, and execution continues with the
        ' coordinate at 0. For example, an unknown column puts the box at X 0 on the right line.
        On Error Resume Next

        'Transformer til skjermkoordinat : 
        Dim x As Integer = dictKar(CInt(Arr(3)))
        Dim y As Integer = DictLinjer(CInt(Arr(4)))


        HovedForm.pnlTekstboks.Location = New Point(x, y)

        HovedForm.txtXinputBox.Visible = True

        HovedForm.pnlTekstboks.Visible = True
        HovedForm.txtXinputBox.Focus()
    End Sub

    Public Sub VisInputBoks(ByVal arr As String())
        Dim id As String = arr(1)
        Dim overskrift As String = arr(2)
        Dim InfoTekst As String = arr(3)
        ' "*" turns on password masking in the input box; any other id leaves the masking as it
        ' is.
        If id = "*" Then
            HovedForm.txtInput.PasswordChar = CChar(id)
        Else
            If CDbl(id) = 0 Then
            End If
        End If

        Try
            HovedForm.pnlInput.Location = New Point(20, 50)
            HovedForm.lblOverskrift.Text = overskrift
            HovedForm.txtMelding.Text = InfoTekst
            HovedForm.btnAvbryt.Visible = True
            HovedForm.btnOK.Visible = True
            HovedForm.pnlInput.Visible = True
            HovedForm.txtInput.Focus()
        Catch ex As Exception
            Dim msg As String = ex.Message
        End Try
    End Sub

    Public Sub VisOppsett()
        HovedForm.StatusPanel.Visible = False
        HovedForm.picTermVindu.Visible = False
        HovedForm.OppsettPanel.Location = New Point(2, 20)
        HovedForm.OppsettPanel.Visible = True
        HovedForm.timerStatus.Enabled = False
    End Sub

    Public Sub VisStatus()
        HovedForm.OppsettPanel.Visible = False
        HovedForm.picTermVindu.Visible = False
        HovedForm.StatusPanel.Location = New Point(2, 20)
        HovedForm.StatusPanel.Visible = True
        HovedForm.timerStatus.Enabled = True
    End Sub

    Public Sub VisHovedBilde()
        HovedForm.OppsettPanel.Visible = False
        HovedForm.StatusPanel.Visible = False
        HovedForm.picTermVindu.Visible = True
        HovedForm.timerStatus.Enabled = False
    End Sub

    Public Function CheckIfStringIsIPadress(ByVal strIP As String) As Boolean
        Dim i As Integer
        Dim deler() As String
        Try
            If strIP.EndsWith(".") = False Then
                deler = strIP.Split(New Char() {"."c})
                If deler.Length = 4 Then
                    CheckIfStringIsIPadress = True
                    For i = 0 To deler.Length - 1
                        If Not Byte.TryParse(deler(i), Globalization.NumberStyles.None, Nothing, Nothing) Then
                            Return False
                        End If
                    Next
                    Return True
                End If
                Return False
            End If
            CheckIfStringIsIPadress = False
        Catch ex As Exception
            CheckIfStringIsIPadress = False
        End Try
    End Function
#End Region

#Region "Logg funksjoner"

    Public Function LoggFeilmelding(ByVal funksjon As String, ByVal tekst As String) As Boolean
        Try
            ' Each call appends one tab-separated line to a file named after the current day, so
            ' all entries of one day share a file.
            Dim writer As New System.IO.StreamWriter("Flash File Store\error_" & Now.ToString("yyyyMMdd") & ".txt", True)
            writer.WriteLine(Now.ToString("HH:mm:ss") + vbTab + funksjon + vbTab + tekst)
            writer.Close()

        Catch ex As Exception
            'DO NOTHING (Finally)
        End Try
    End Function

    Public Function LoggDebug(ByVal tekst As String) As Boolean
        Try
            ' Same daily-file pattern as LoggFeilmelding, in a separate debug file without the
            ' function column.
            Dim writer As New System.IO.StreamWriter("Flash File Store\debug_" & Now.ToString("yyyyMMdd") & ".txt", True)
            writer.WriteLine(Now.ToString("HH:mm:ss") + vbTab + tekst)
            writer.Close()

        Catch ex As Exception
            'DO NOTHING (Finally)
        End Try
    End Function

#End Region

    Public Enum DrawShapes As Integer
        Ingenting = 0
        Firkant = 1
        Sirkel = 2
        VertikalLinje = 3
        HorisontalLinje = 4
        Tekst = 5
    End Enum

End Module
