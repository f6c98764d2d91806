' Stand-in for the handheld's scanner SDK (Intermec.DataCollection), with only the members the
' terminal calls: each line read from standard input is one scan, raised through BarcodeRead on the
' thread that created the reader, while ScannerEnable is True.
Imports System.Threading
Imports System.Windows.Forms

Namespace Intermec.DataCollection

    Public Class BarcodeReadEventArgs
        Inherits EventArgs
        Public strDataBuffer As String
    End Class

    Public Class BarcodeReaderException
        Inherits Exception
    End Class

    Public Delegate Sub BarcodeReadEventHandler(ByVal sender As Object, ByVal bre As BarcodeReadEventArgs)

    Public Class BarcodeReader
        Public Event BarcodeRead As BarcodeReadEventHandler
        Public ContinuesScan As Boolean
        Public ScannerEnable As Boolean

        ' Its handle belongs to the creating thread, so scans are handed over through it.
        Private ReadOnly eier As New Control()

        Public Sub New()
            eier.CreateControl()
        End Sub

        Public Sub ThreadedRead(ByVal start As Boolean)
            If start Then
                Dim leser As New Thread(AddressOf LesInndata)
                leser.IsBackground = True
                leser.Start()
            End If
        End Sub

        Private Sub LesInndata()
            Dim linje As String = Console.In.ReadLine()
            Do While linje IsNot Nothing
                eier.BeginInvoke(New Action(Of String)(AddressOf Lever), linje)
                linje = Console.In.ReadLine()
            Loop
        End Sub

        Private Sub Lever(ByVal linje As String)
            If ScannerEnable Then
                RaiseEvent BarcodeRead(Me, New BarcodeReadEventArgs With {.strDataBuffer = linje})
            End If
        End Sub
    End Class

End Namespace
