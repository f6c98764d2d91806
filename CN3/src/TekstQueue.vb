' Queues text items built from string arrays and paints them onto a Graphics surface. Add turns
' each array into a TekstObject, and SkrivTekstTilSkjerm walks the queue in order. It splits each
' item's text on backslashes into rows, can word-wrap rows against the owner form's width, and
' hands each row to DrawText or DrawCenteredText. Row positions come from the item's X and its Y
' plus the row index, mapped through DictLinjer and dictKar. ClearScreen blanks the surface to
' black and leaves the queued items in place, whereas Clear empties the queue.
Imports System.Collections.Generic
Imports System.Linq

Public Class TekstQueue
    Inherits System.Collections.Queue
    Private Linje As Dictionary(Of Integer, Double)
    Private Owner As HovedForm

    Sub New(ByVal owner As HovedForm)
        Me.Owner = owner
    End Sub

    ''' <summary>
    ''' If building the TekstObject throws, nothing is enqueued and the error is discarded.
    ''' </summary>
    Sub Add(ByVal strArray() As String)
        Try
            Dim tobj As New TekstObject(strArray)
            Me.Enqueue(tobj)
        Catch ex As Exception
            Dim str As String = ex.Message
        End Try
    End Sub

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count
        End Get
    End Property

    Public Overrides Sub Clear()
        MyBase.Clear()
    End Sub
    Sub ClearScreen(ByVal g As Graphics)
        g.Clear(Color.Black)
    End Sub

    Private Sub DrawText(ByVal g As Graphics, ByVal font As Font, ByVal color As Color, ByVal text As String, ByVal x As Integer, ByVal y As Integer)
        If String.IsNullOrEmpty(text) Then Exit Sub

        Dim locY As Double = DictLinjer(y)
        Dim locX As Double = dictKar(x)

        Using brush As New SolidBrush(color)
            g.DrawString(text, font, brush, CSng(locX), CSng(locY))
        End Using
    End Sub
    Private Sub DrawCenteredText(ByVal g As Graphics, ByVal font As Font, ByVal color As Color, ByVal text As String, ByVal y As Integer)
        If String.IsNullOrEmpty(text) Then Exit Sub

        Dim locY As Double = DictLinjer(y)
        ' Centres against the owner form's width: a form 240 wide and text 100 wide gives x = 70.
        ' Text wider than the form is pinned to 0.
        Dim locX As Double = (Owner.Width - g.MeasureString(text, font).Width) / 2

        If locX < 0 Then
            locX = 0
        End If

        Using brush As New SolidBrush(color)
            g.DrawString(text, font, brush, CSng(locX), CSng(locY))
        End Using
    End Sub
    Sub SkrivTekstTilSkjerm(ByVal g As Graphics)
        Try
            Dim t As Integer

            For Each tobj As TekstObject In Me
                Dim lines As New List(Of String)(tobj.Tekst.Split("\"c))

                t = 0
                While t < lines.Count
                    Dim line As String = lines(t)

                    If tobj.WrapText Then
                        Dim wrap As String = String.Empty
                        ' Peels words off the end until the row fits. A row with no space after
                        ' its first character stays too wide and is drawn as it is.
                        Do While g.MeasureString(line, tobj.Font).Width > Owner.Width
                            ' Find siste mellomrom
                            Dim space As Integer = line.LastIndexOf(" ")
                            ' Fant ikke flere mellomrom
                            If space <= 0 Then
                                Exit Do
                            End If

                            ' Flytter tekst
                            wrap = line.Substring(space) + wrap
                            line = line.Substring(0, space)
                        Loop

                        If Not String.IsNullOrEmpty(wrap) Then
                            ' The overflow, which still starts with its space, becomes the next
                            ' row and is wrapped again on its own turn.
                            lines.Insert(t + 1, wrap)
                        End If
                    End If

                    If tobj.Centered Then
                        ' Trim drops the leading space that wrapped rows carry, so it does not
                        ' skew the centring.
                        DrawCenteredText(g, tobj.Font, tobj.FontColor, line.Trim(), tobj.Y + t)
                    Else
                        DrawText(g, tobj.Font, tobj.FontColor, line, tobj.X, tobj.Y + t)
                    End If

                    t += 1
                End While
            Next

        Catch ex As Exception
        End Try
    End Sub

End Class
