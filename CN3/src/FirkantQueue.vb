''' <summary>
''' A queue of Firkant objects built from string arrays and painted onto the owner form. Add builds
''' a Firkant and enqueues it; if construction throws, the exception is caught and nothing is added.
''' TegnFirkant fills each rectangle in queue order and scales its width by the owner form's width
''' divided by 40. For example, a width of 4 on an 800-pixel form fills 80 pixels.
''' </summary>
Public Class FirkantQueue
    Inherits Queue
    Private Owner As HovedForm

    Public Sub New(ByVal owner As HovedForm)
        Me.Owner = owner
    End Sub
    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property
    Public Overrides Sub Clear()
        MyBase.Clear()
    End Sub
    Public Overloads Sub Add(ByVal strArray() As String)

        Try
            Dim objFirkant As Firkant = New Firkant(strArray)
            Enqueue(objFirkant)
        Catch exp As Exception
            Dim strMessage As String = exp.Message
        End Try
    End Sub
    Public Sub TegnFirkant(ByVal g As Graphics)
        Dim objBrush As SolidBrush
        Dim objFirkant As Firkant
        For Each objFirkant In Me
            objBrush = New SolidBrush(objFirkant.FargeFyll)
            g.FillRectangle(objBrush, objFirkant.X, objFirkant.Y, CSng(objFirkant.Width * (Owner.Width / 40)), objFirkant.Height)
            objBrush.Dispose()
        Next
    End Sub


End Class
