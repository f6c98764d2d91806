' Stand-in for the handheld's tone generator (Intermec.Device), with only the members the terminal
' calls: a tone is written to standard output as the frequency and duration asked for.
Namespace Intermec.Device.Audio

    Public Class Tone
        Public Enum VOLUME
            Standard = &H22222222
        End Enum

        Public Shared ReadOnly Property IsAudioToneSupported() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Shared Sub Play(ByVal frekvens As Integer, ByVal millisekunder As Integer, ByVal volum As VOLUME)
            Console.WriteLine("Tone " & frekvens & " Hz " & millisekunder & " ms")
        End Sub
    End Class

End Namespace
