''' <summary>
''' Event data that carries a string array, handed back unchanged through the read-only strArray
''' property.
''' </summary>
Public Class ArrayEventArgs
    Inherits EventArgs

    Private m_strArray() As String

    Public Sub New(ByVal m_Array() As String)
        m_strArray = m_Array
    End Sub
    Public ReadOnly Property strArray() As String()
        Get
            Return m_strArray
        End Get
    End Property
End Class
