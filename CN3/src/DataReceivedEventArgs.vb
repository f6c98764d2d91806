''' <summary>
''' Event data carrying one message string, set once in the constructor and exposed read-only as
''' Message.
''' </summary>
Public Class DataReceivedEventArgs
    Inherits EventArgs

    Private m_Message As String

    Public Sub New(ByVal _Message As String)
        m_Message = _Message
    End Sub
    Public ReadOnly Property Message() As String
        Get
            Return m_Message
        End Get

    End Property
End Class
