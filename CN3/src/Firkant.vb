''' <summary>
''' Holds one rectangle's drawing settings, all derived from a string array once in the constructor.
''' Index 3 becomes the width and index 2 the thickness, both by implicit conversion to Integer.
''' Index 1 is kept as the line style. Indexes 4 and 9 are looked up in DictLinjer for the height
''' and the top position, and index 8 in DictKar for the left position. Indexes 5 and 6 go through
''' Cn3Button.GetColor for the stroke and fill colors. An array with fewer than ten items, or a
''' non-numeric width or thickness, makes the constructor throw. Setting Arr later does not
''' recompute any of these values.
''' </summary>
Public Class Firkant
    Private m_Arr() As String
    Private m_LinjeStil As String
    Private m_Fargestrek As Color
    Private m_Tykkelse As Integer
    Private m_FargeFyll As Color
    Private m_LocX As Integer
    Private m_LocY As Integer
    Private m_Width As Integer
    Private m_Height As Integer


    Public Sub New(ByVal strArray() As String)
        m_Arr = strArray
        m_Width = m_Arr(3)
        m_Height = DictLinjer.Item(m_Arr(4))
        m_FargeFyll = Cn3Button.GetColor(m_Arr(6))
        m_Fargestrek = Cn3Button.GetColor(m_Arr(5))
        m_LinjeStil = m_Arr(1)
        m_Tykkelse = m_Arr(2)
        m_LocX = DictKar.Item(m_Arr(8))
        m_LocY = DictLinjer.Item(m_Arr(9))
    End Sub
    Public Property Arr() As String()
        Get
            Return m_Arr
        End Get
        Set(ByVal Value As String())
            m_Arr = Value
        End Set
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
    Public ReadOnly Property LinjeStil() As String
        Get
            Return m_LinjeStil
        End Get
    End Property
    Public ReadOnly Property FargeStrek() As Color
        Get
            Return m_Fargestrek
        End Get
    End Property
    Public ReadOnly Property Tykkelse() As Integer
        Get
            Return m_Tykkelse
        End Get
    End Property
    Public ReadOnly Property Width() As Integer
        Get
            Return m_Width
        End Get
    End Property
    Public ReadOnly Property Height() As Integer
        Get
            Return m_Height
        End Get
    End Property

    Public ReadOnly Property FargeFyll() As Color
        Get
            Return m_FargeFyll
        End Get

    End Property
End Class
