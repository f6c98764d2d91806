Public Class Time


    Declare Function GetSystemTime Lib "CoreDll.dll" (ByRef lpSystemTime As SYSTEMTIME) As UInt32
    Declare Function SetSystemTime Lib "CoreDll.dll" (ByRef lpSystemTime As SYSTEMTIME) As UInt32

    Public Sub GetTime()

        Dim st As New SYSTEMTIME    'Declare st to be a SYSTEMTIME vaiable

        ' GetSystemTime reports UTC, so the shown hour is not local time.
        GetSystemTime(st)
        MsgBox("Current Time: " & st.wHour.ToString & ":" & st.wMinute.ToString)

    End Sub

    Public Sub SetTime(ByVal hHour As Int16, ByVal mMin As Int16, ByVal sSec As Int16)

        Dim st As New SYSTEMTIME    'Declare st to be a SYSTEMTIME vaiable

        ' Read first so the date and milliseconds carry over unchanged.
        GetSystemTime(st)

        ' Two hours are taken off the given hour before it is stored, so 01 becomes 23.
        st.wHour = (hHour + 22) Mod 24
        st.wMinute = mMin
        st.wSecond = sSec
        SetSystemTime(st)


    End Sub

    Public Sub SetDate(ByVal dDag As Int16, ByVal mMnd As Int16, ByVal aAr As Int16)

        Dim st As New SYSTEMTIME
        ' The current time of day is kept; only day, month and year change.
        GetSystemTime(st)

        st.wDay = dDag
        st.wMonth = mMnd
        st.wYear = aAr


        SetSystemTime(st)


    End Sub

    ''' <summary>
    ''' Field order and 16-bit size must match the Win32 SYSTEMTIME layout.
    ''' </summary>
    Structure SYSTEMTIME
        Public wYear As Int16
        Public wMonth As Int16
        Public wDayOfWeek As Int16
        Public wDay As Int16
        Public wHour As Int16
        Public wMinute As Int16
        Public wSecond As Int16
        Public wMilliseconds As Int16
    End Structure

End Class
