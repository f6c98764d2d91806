''' <summary>
''' Turns one split text record into the settings needed to draw a string. Field 1 is the decoded
''' text, 2 the font name, 3 the size, 4 the style as an integer, 5 the colour, 6 and 7 the
''' position, and an optional field 8 the wrap flag. On Error Resume Next lets any field that fails
''' to convert leave its member at the default, and the constructor continues with the next step.
''' </summary>
Public Class TekstObject

#Region "Declarations"
    Private m_Arr As String()
    Private m_Tekst As String
    Private m_Font As Font
    Private m_FontSize As Integer
    Private m_FontColor As Color

    Private m_LocX As Integer
    Private m_LocY As Integer

    Private m_Breaktext As Boolean

    Private cent As Boolean
#End Region

#Region "Konstruktør"

    Public Sub New(ByVal strArray As String())
        On Error Resume Next
        m_Arr = strArray

        'Setter alle variabler : 
        m_Tekst = Utils.Decode(m_Arr(1))

        m_FontSize = CInt(m_Arr(3))

        m_FontColor = Cn3Button.GetColor(m_Arr(5))

        ' An empty X field marks the text as centered and leaves X at 0.
        If String.IsNullOrEmpty(m_Arr(6)) Then
            cent = True
        Else
            m_LocX = CInt(m_Arr(6))
        End If

        m_LocY = CInt(m_Arr(7))

        Dim tFontName As String = m_Arr(2)

        m_Font = New Font(tFontName, m_FontSize, CType(CInt(m_Arr(4)), FontStyle))

        ' Records with only eight fields have no wrap flag, so WrapText stays False. CBool accepts
        ' "True", "False" or a number, where any value other than 0 counts as True.
        If m_Arr.Length >= 9 Then
            m_Breaktext = CBool(m_Arr(8))
        End If

    End Sub

#Region "Egenskaper"


    Public ReadOnly Property Tekst() As String
        Get
            Return m_Tekst

        End Get

    End Property

    Public ReadOnly Property Font() As Font
        Get
            Return m_Font

        End Get
    End Property

    Public ReadOnly Property FontSize() As Integer
        Get
            Return m_FontSize

        End Get
    End Property

    Public ReadOnly Property FontColor() As Color
        Get
            Return m_FontColor

        End Get
    End Property

    Public ReadOnly Property X() As Integer
        Get
            Return m_LocX

        End Get
    End Property

    Public ReadOnly Property Y() As Integer
        Get
            Return m_LocY

        End Get
    End Property

    Public ReadOnly Property Centered() As Boolean
        Get
            Return cent

        End Get
    End Property

    Public ReadOnly Property WrapText() As Boolean
        Get
            Return m_Breaktext

        End Get
    End Property

#End Region

#End Region

End Class
