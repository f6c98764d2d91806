''' <summary>
''' One line segment parsed from a server record. LinjeQueue holds these and paints them in the
''' order they arrived.
''' </summary>
Public Class LineObject

    Private m_Arr As String()
    Private m_LinjeStil As String
    Private m_Farge As Color
    Private m_Lengde As Integer

    Private m_X1 As Integer
    Private m_X2 As Integer
    Private m_Y1 As Integer
    Private m_Y2 As Integer

#Region "Konstruktør"

    ''' <summary>
    ''' Record fields used: 3 = length, 4 = colour, 5 = x1, 6 = y1. A non-numeric field makes CInt
    ''' throw out of the constructor.
    ''' </summary>
    Public Sub New(ByVal strArr As String(), ByVal type As LinjeType)
        m_Arr = strArr

        'Setter objektets "start verdier" (en horisontal linje eller en loddrett linje) :
        '   x1,y1 : [Linjen tegnes fra x1,y1 og ut i en retning)
        '   x2,y2 : (Lengden på linjen, 
        '           Horisontal : x2 > x1 og y1 = y2
        '           Vertikal : y2 > y1 og x1 = x2
        m_X1 = CInt(strArr(5))
        m_Y1 = CInt(strArr(6))
        m_Lengde = CInt(strArr(3))

        'Setter farge
        m_Farge = Cn3Button.GetColor(strArr(4))

        'Så setter vi variabler for x2 og y2, dvs. endepunktet for tegning av linje
        If type = LinjeType.Horisontal Then
            m_X2 = m_Lengde
            m_Y2 = m_Y1
        ElseIf type = LinjeType.Vertikal Then
            m_X2 = m_X1
            m_Y2 = m_Lengde
        End If
    End Sub

#End Region

#Region "Metoder"

    Public Property LineType() As LinjeType
        Get

        End Get
        Set(ByVal Value As LinjeType)

        End Set
    End Property

#End Region

#Region "Egenskaper"

    Public ReadOnly Property X1() As Integer
        Get
            Return m_X1

        End Get
    End Property

    Public ReadOnly Property X2() As Integer
        Get
            Return m_X2

        End Get
    End Property

    Public ReadOnly Property Y1() As Integer
        Get
            Return m_Y1

        End Get
    End Property

    Public ReadOnly Property Y2() As Integer
        Get
            Return m_Y2

        End Get
    End Property

    Public ReadOnly Property Farge() As Color
        Get
            Return m_Farge

        End Get

    End Property
#End Region


End Class


#Region "LinjeQueue : "

''' <summary>
''' Lines stay queued after drawing, so every repaint draws all of them again until Clear is called.
''' </summary>
Public Class LinjeQueue
    Inherits Queue

#Region "Egenskaper"

    Public Overrides ReadOnly Property Count() As Integer
        Get
            Return MyBase.Count

        End Get

    End Property

#End Region

#Region "Metoder"

    Public Overrides Sub Clear()
        MyBase.Clear()
    End Sub

    ''' <summary>
    ''' A record that fails to parse is dropped, and no error reaches the caller.
    ''' </summary>
    Public Sub Add(ByVal strArray As String(), ByVal type As LinjeType)
        Try
            Dim linje As New LineObject(strArray, type)
            Enqueue(linje)
        Catch ex As Exception
            Dim msg As String = ex.Message

        End Try
    End Sub

    Public Sub TegnLinje(ByVal g As Graphics)
        For Each linje As LineObject In Me
            Dim p As New Pen(linje.Farge)
            g.DrawLine(p, linje.X1, linje.Y1, linje.X2, linje.Y2)
            p.Dispose()

        Next
    End Sub

#End Region


End Class

#End Region
