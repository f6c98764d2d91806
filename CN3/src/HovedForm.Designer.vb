<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class HovedForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Private mainMenu1 As System.Windows.Forms.MainMenu

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(HovedForm))
        Me.mainMenu1 = New System.Windows.Forms.MainMenu()
        Me.btnHoved = New System.Windows.Forms.Button()
        Me.btnStatus = New System.Windows.Forms.Button()
        Me.btnOppsett = New System.Windows.Forms.Button()
        Me.lblTilkobling = New System.Windows.Forms.Label()
        Me.StatusPanel = New System.Windows.Forms.Panel()
        Me.btnRenewIP = New System.Windows.Forms.Button()
        Me.lblIP = New System.Windows.Forms.Label()
        Me.lblIPinfo = New System.Windows.Forms.Label()
        Me.lblMAC = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.lblSpeed = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblSSID = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.OppsettPanel = New System.Windows.Forms.Panel()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtPort = New System.Windows.Forms.TextBox()
        Me.txtIP = New System.Windows.Forms.TextBox()
        Me.btnLagre = New System.Windows.Forms.Button()
        Me.picTermVindu = New System.Windows.Forms.PictureBox()
        Me.tmrTilkoblet = New System.Windows.Forms.Timer()
        Me.pnlInput = New System.Windows.Forms.Panel()
        Me.btnAvbryt = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.txtInput = New System.Windows.Forms.TextBox()
        Me.txtMelding = New System.Windows.Forms.TextBox()
        Me.lblOverskrift = New System.Windows.Forms.Label()
        Me.timerStatus = New System.Windows.Forms.Timer()
        Me.txtXinputBox = New System.Windows.Forms.TextBox()
        Me.pnlTekstboks = New System.Windows.Forms.Panel()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtId = New System.Windows.Forms.TextBox()
        Me.StatusPanel.SuspendLayout()
        Me.OppsettPanel.SuspendLayout()
        Me.pnlInput.SuspendLayout()
        Me.pnlTekstboks.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnHoved
        '
        Me.btnHoved.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.btnHoved.Location = New System.Drawing.Point(0, 0)
        Me.btnHoved.Name = "btnHoved"
        Me.btnHoved.Size = New System.Drawing.Size(57, 18)
        Me.btnHoved.TabIndex = 0
        Me.btnHoved.Text = "Hoved"
        '
        'btnStatus
        '
        Me.btnStatus.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.btnStatus.Location = New System.Drawing.Point(56, 0)
        Me.btnStatus.Name = "btnStatus"
        Me.btnStatus.Size = New System.Drawing.Size(60, 18)
        Me.btnStatus.TabIndex = 1
        Me.btnStatus.Text = "Status"
        '
        'btnOppsett
        '
        Me.btnOppsett.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.btnOppsett.Location = New System.Drawing.Point(113, 0)
        Me.btnOppsett.Name = "btnOppsett"
        Me.btnOppsett.Size = New System.Drawing.Size(56, 18)
        Me.btnOppsett.TabIndex = 2
        Me.btnOppsett.Text = "Oppsett"
        '
        'lblTilkobling
        '
        Me.lblTilkobling.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblTilkobling.Location = New System.Drawing.Point(166, 0)
        Me.lblTilkobling.Name = "lblTilkobling"
        Me.lblTilkobling.Size = New System.Drawing.Size(74, 18)
        Me.lblTilkobling.Text = "Tilkobling"
        Me.lblTilkobling.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'StatusPanel
        '
        Me.StatusPanel.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.StatusPanel.Controls.Add(Me.btnRenewIP)
        Me.StatusPanel.Controls.Add(Me.lblIP)
        Me.StatusPanel.Controls.Add(Me.lblIPinfo)
        Me.StatusPanel.Controls.Add(Me.lblMAC)
        Me.StatusPanel.Controls.Add(Me.Label7)
        Me.StatusPanel.Controls.Add(Me.lblSpeed)
        Me.StatusPanel.Controls.Add(Me.Label6)
        Me.StatusPanel.Controls.Add(Me.lblSSID)
        Me.StatusPanel.Controls.Add(Me.Label5)
        Me.StatusPanel.Controls.Add(Me.Label4)
        Me.StatusPanel.Location = New System.Drawing.Point(554, 17)
        Me.StatusPanel.Name = "StatusPanel"
        Me.StatusPanel.Size = New System.Drawing.Size(234, 203)
        '
        'btnRenewIP
        '
        Me.btnRenewIP.BackColor = System.Drawing.SystemColors.ControlDark
        Me.btnRenewIP.Location = New System.Drawing.Point(149, 80)
        Me.btnRenewIP.Name = "btnRenewIP"
        Me.btnRenewIP.Size = New System.Drawing.Size(72, 39)
        Me.btnRenewIP.TabIndex = 11
        Me.btnRenewIP.Text = "Renew IP"
        '
        'lblIP
        '
        Me.lblIP.BackColor = System.Drawing.SystemColors.HighlightText
        Me.lblIP.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblIP.Location = New System.Drawing.Point(35, 104)
        Me.lblIP.Name = "lblIP"
        Me.lblIP.Size = New System.Drawing.Size(100, 15)
        '
        'lblIPinfo
        '
        Me.lblIPinfo.BackColor = System.Drawing.SystemColors.HighlightText
        Me.lblIPinfo.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblIPinfo.Location = New System.Drawing.Point(35, 79)
        Me.lblIPinfo.Name = "lblIPinfo"
        Me.lblIPinfo.Size = New System.Drawing.Size(100, 15)
        '
        'lblMAC
        '
        Me.lblMAC.BackColor = System.Drawing.SystemColors.HighlightText
        Me.lblMAC.Location = New System.Drawing.Point(35, 54)
        Me.lblMAC.Name = "lblMAC"
        Me.lblMAC.Size = New System.Drawing.Size(185, 15)
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label7.Location = New System.Drawing.Point(3, 54)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(31, 15)
        Me.Label7.Text = "MAC:"
        '
        'lblSpeed
        '
        Me.lblSpeed.BackColor = System.Drawing.SystemColors.HighlightText
        Me.lblSpeed.Location = New System.Drawing.Point(173, 29)
        Me.lblSpeed.Name = "lblSpeed"
        Me.lblSpeed.Size = New System.Drawing.Size(47, 15)
        '
        'Label6
        '
        Me.Label6.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label6.Location = New System.Drawing.Point(141, 29)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(36, 15)
        Me.Label6.Text = "Speed:"
        '
        'lblSSID
        '
        Me.lblSSID.BackColor = System.Drawing.SystemColors.HighlightText
        Me.lblSSID.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblSSID.Location = New System.Drawing.Point(35, 29)
        Me.lblSSID.Name = "lblSSID"
        Me.lblSSID.Size = New System.Drawing.Size(100, 15)
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 7.0!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(3, 33)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(31, 13)
        Me.Label5.Text = "SSID:"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.Label4.ForeColor = System.Drawing.Color.Yellow
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(234, 22)
        Me.Label4.Text = "Status"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'OppsettPanel
        '
        Me.OppsettPanel.BackColor = System.Drawing.Color.Yellow
        Me.OppsettPanel.Controls.Add(Me.Label8)
        Me.OppsettPanel.Controls.Add(Me.txtId)
        Me.OppsettPanel.Controls.Add(Me.Label3)
        Me.OppsettPanel.Controls.Add(Me.Label2)
        Me.OppsettPanel.Controls.Add(Me.Label1)
        Me.OppsettPanel.Controls.Add(Me.txtPort)
        Me.OppsettPanel.Controls.Add(Me.txtIP)
        Me.OppsettPanel.Controls.Add(Me.btnLagre)
        Me.OppsettPanel.Location = New System.Drawing.Point(300, 17)
        Me.OppsettPanel.Name = "OppsettPanel"
        Me.OppsettPanel.Size = New System.Drawing.Size(234, 203)
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 11.0!, System.Drawing.FontStyle.Bold)
        Me.Label3.ForeColor = System.Drawing.Color.Yellow
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(234, 22)
        Me.Label3.Text = "Oppsett"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(29, 78)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(69, 20)
        Me.Label2.Text = "Port:"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(29, 50)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 20)
        Me.Label1.Text = "IP adresse:"
        '
        'txtPort
        '
        Me.txtPort.BackColor = System.Drawing.Color.Lime
        Me.txtPort.Font = New System.Drawing.Font("Tahoma", 10.0!, System.Drawing.FontStyle.Regular)
        Me.txtPort.Location = New System.Drawing.Point(104, 76)
        Me.txtPort.MaxLength = 6
        Me.txtPort.Name = "txtPort"
        Me.txtPort.Size = New System.Drawing.Size(109, 23)
        Me.txtPort.TabIndex = 2
        Me.txtPort.Text = "1002"
        '
        'txtIP
        '
        Me.txtIP.Location = New System.Drawing.Point(104, 49)
        Me.txtIP.Name = "txtIP"
        Me.txtIP.Size = New System.Drawing.Size(109, 21)
        Me.txtIP.TabIndex = 1
        '
        'btnLagre
        '
        Me.btnLagre.BackColor = System.Drawing.Color.White
        Me.btnLagre.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Regular)
        Me.btnLagre.Location = New System.Drawing.Point(141, 133)
        Me.btnLagre.Name = "btnLagre"
        Me.btnLagre.Size = New System.Drawing.Size(72, 20)
        Me.btnLagre.TabIndex = 0
        Me.btnLagre.Text = "Lagre"
        '
        'picTermVindu
        '
        Me.picTermVindu.BackColor = System.Drawing.SystemColors.WindowText
        Me.picTermVindu.Location = New System.Drawing.Point(0, 17)
        Me.picTermVindu.Name = "picTermVindu"
        Me.picTermVindu.Size = New System.Drawing.Size(240, 209)
        '
        'tmrTilkoblet
        '
        Me.tmrTilkoblet.Enabled = True
        Me.tmrTilkoblet.Interval = 5000
        '
        'pnlInput
        '
        Me.pnlInput.BackColor = System.Drawing.Color.Silver
        Me.pnlInput.Controls.Add(Me.btnAvbryt)
        Me.pnlInput.Controls.Add(Me.btnOK)
        Me.pnlInput.Controls.Add(Me.txtInput)
        Me.pnlInput.Controls.Add(Me.txtMelding)
        Me.pnlInput.Controls.Add(Me.lblOverskrift)
        Me.pnlInput.Location = New System.Drawing.Point(804, 37)
        Me.pnlInput.Name = "pnlInput"
        Me.pnlInput.Size = New System.Drawing.Size(217, 170)
        '
        'btnAvbryt
        '
        Me.btnAvbryt.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.btnAvbryt.Location = New System.Drawing.Point(114, 147)
        Me.btnAvbryt.Name = "btnAvbryt"
        Me.btnAvbryt.Size = New System.Drawing.Size(42, 20)
        Me.btnAvbryt.TabIndex = 4
        Me.btnAvbryt.Text = "Avbryt"
        '
        'btnOK
        '
        Me.btnOK.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.btnOK.Location = New System.Drawing.Point(162, 147)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(37, 20)
        Me.btnOK.TabIndex = 3
        Me.btnOK.Text = "OK"
        '
        'txtInput
        '
        Me.txtInput.Location = New System.Drawing.Point(19, 120)
        Me.txtInput.Name = "txtInput"
        Me.txtInput.Size = New System.Drawing.Size(180, 21)
        Me.txtInput.TabIndex = 2
        '
        'txtMelding
        '
        Me.txtMelding.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.txtMelding.Location = New System.Drawing.Point(19, 28)
        Me.txtMelding.Multiline = True
        Me.txtMelding.Name = "txtMelding"
        Me.txtMelding.Size = New System.Drawing.Size(180, 86)
        Me.txtMelding.TabIndex = 1
        '
        'lblOverskrift
        '
        Me.lblOverskrift.BackColor = System.Drawing.SystemColors.ActiveBorder
        Me.lblOverskrift.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.lblOverskrift.Location = New System.Drawing.Point(0, 0)
        Me.lblOverskrift.Name = "lblOverskrift"
        Me.lblOverskrift.Size = New System.Drawing.Size(217, 20)
        Me.lblOverskrift.Text = "test"
        Me.lblOverskrift.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'timerStatus
        '
        Me.timerStatus.Interval = 500
        '
        'txtXinputBox
        '
        Me.txtXinputBox.Location = New System.Drawing.Point(0, 0)
        Me.txtXinputBox.Name = "txtXinputBox"
        Me.txtXinputBox.Size = New System.Drawing.Size(60, 21)
        Me.txtXinputBox.TabIndex = 5
        Me.txtXinputBox.Visible = False
        '
        'pnlTekstboks
        '
        Me.pnlTekstboks.BackColor = System.Drawing.Color.Transparent
        Me.pnlTekstboks.Controls.Add(Me.txtXinputBox)
        Me.pnlTekstboks.Location = New System.Drawing.Point(1033, 172)
        Me.pnlTekstboks.Name = "pnlTekstboks"
        Me.pnlTekstboks.Size = New System.Drawing.Size(200, 21)
        Me.pnlTekstboks.Visible = False
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(28, 106)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(69, 20)
        Me.Label8.Text = "Identitet:"
        '
        'txtId
        '
        Me.txtId.Location = New System.Drawing.Point(103, 105)
        Me.txtId.Name = "txtId"
        Me.txtId.Size = New System.Drawing.Size(109, 21)
        Me.txtId.TabIndex = 4
        '
        'HovedForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(96.0!, 96.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Dpi
        Me.ClientSize = New System.Drawing.Size(240, 268)
        Me.Controls.Add(Me.pnlTekstboks)
        Me.Controls.Add(Me.pnlInput)
        Me.Controls.Add(Me.picTermVindu)
        Me.Controls.Add(Me.OppsettPanel)
        Me.Controls.Add(Me.StatusPanel)
        Me.Controls.Add(Me.lblTilkobling)
        Me.Controls.Add(Me.btnOppsett)
        Me.Controls.Add(Me.btnStatus)
        Me.Controls.Add(Me.btnHoved)
        Me.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mainMenu1
        Me.MinimizeBox = False
        Me.Name = "HovedForm"
        Me.Text = "wTerm "
        Me.StatusPanel.ResumeLayout(False)
        Me.OppsettPanel.ResumeLayout(False)
        Me.pnlInput.ResumeLayout(False)
        Me.pnlTekstboks.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnHoved As System.Windows.Forms.Button
    Friend WithEvents btnStatus As System.Windows.Forms.Button
    Friend WithEvents btnOppsett As System.Windows.Forms.Button
    Friend WithEvents lblTilkobling As System.Windows.Forms.Label
    Friend WithEvents StatusPanel As System.Windows.Forms.Panel
    Friend WithEvents OppsettPanel As System.Windows.Forms.Panel
    Friend WithEvents btnLagre As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtPort As System.Windows.Forms.TextBox
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents picTermVindu As System.Windows.Forms.PictureBox
    Friend WithEvents tmrTilkoblet As System.Windows.Forms.Timer
    Friend WithEvents pnlInput As System.Windows.Forms.Panel
    Friend WithEvents lblOverskrift As System.Windows.Forms.Label
    Friend WithEvents txtInput As System.Windows.Forms.TextBox
    Friend WithEvents txtMelding As System.Windows.Forms.TextBox
    Friend WithEvents btnAvbryt As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents lblSSID As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents timerStatus As System.Windows.Forms.Timer
    Friend WithEvents lblSpeed As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblMAC As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblIPinfo As System.Windows.Forms.Label
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents btnRenewIP As System.Windows.Forms.Button
    Friend WithEvents txtXinputBox As System.Windows.Forms.TextBox
    Friend WithEvents pnlTekstboks As System.Windows.Forms.Panel
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtId As System.Windows.Forms.TextBox

End Class
