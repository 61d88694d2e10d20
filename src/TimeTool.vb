' Reads and sets the device clock through GetSystemTime and SetSystemTime in coredll.dll, and
' exposes each date or time field as a shared string property. Each getter fills a new SYSTEMTIME,
' which holds UTC. Each setter reads the current UTC time, replaces one field and writes the whole
' structure back, so the other fields keep their values from that moment. Only the hour is
' converted between UTC and local time; minute, second, day, month and year are read and written
' as UTC values.
Imports System.Runtime.InteropServices
Public Class TimeTool

    ''' <summary>
    ''' The eight 16-bit fields are marshaled in declaration order to match the native SYSTEMTIME
    ''' layout, so the order must not change.
    ''' </summary>
    Private Structure SYSTEMTIME
        Public wYear As UInt16
        Public wMonth As UInt16
        Public wDayOfWeek As UInt16
        Public wDay As UInt16
        Public wHour As UInt16
        Public wMinute As UInt16
        Public wSecond As UInt16
        Public wMilliseconds As UInt16
    End Structure

    ''' <summary>
    ''' ByRef passes a pointer, so the native call fills the caller's structure in place.
    ''' </summary>
    <DllImport("coredll.dll", EntryPoint:="GetSystemTime")> _
    Private Shared Sub GetSystemTime(ByRef lpSystemTime As SYSTEMTIME)
    End Sub

    <DllImport("coredll.dll", EntryPoint:="SetSystemTime")> _
    Private Shared Function SetSystemTime(ByRef lpSystemTime As SYSTEMTIME) As UInt32
    End Function

    Public Shared Property SystemTime_Hour() As String
        Get
            Dim l_objTimeSpan As TimeSpan

            'itt kérdezzük le az aktuális időt
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)

            ' The offset is UTC minus local, so local time is UTC minus the offset.
            Try
                'lekérdezzük az időzóna eltérést
                l_objTimeSpan = DateTime.UtcNow - DateTime.Now

            Catch ex As Exception
                'Ha hiba volna a számítás során, akkor
                'az alapértelmezett időeltolódást használjuk,
                'ez Magyarországon 1 óra
                l_objTimeSpan = TimeSpan.FromHours(1)

            End Try

            ' Example: UTC hour 23 with an offset of -2 hours gives 25, then 1. TimeSpan.Hours is
            ' only the whole-hour part, so any minutes in the offset are dropped.
            Return (((System.Convert.ToInt32(st.wHour) - l_objTimeSpan.Hours) Mod 24 + 24) Mod 24).ToString()
        End Get
        Set(ByVal value As String)
            Dim l_objTimeSpan As TimeSpan

            'itt kérdezzük le az aktuális időt
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)

            Try
                'lekérdezzük az időzóna eltérést
                l_objTimeSpan = DateTime.UtcNow - DateTime.Now

            Catch ex As Exception
                'Ha hiba volna a számítás során, akkor
                'az alapértelmezett időeltolódást használjuk,
                'ez Magyarországon 1 óra
                l_objTimeSpan = TimeSpan.FromHours(1)

            End Try

            'az időeltolódással növelt új érték
            'és 24 maradékosztva ezzel
            st.wHour = System.Convert.ToUInt16(((CInt(value) + l_objTimeSpan.Hours) Mod 24 + 24) Mod 24)

            ' The hour above is wrapped with Mod 24, then plus 24, then Mod 24 again, because VB
            ' Mod keeps the sign of the dividend. For example, value 0 with an offset of -2 hours
            ' gives -2, which becomes 22.
            SetSystemTime(st)
        End Set
    End Property
    Public Shared Property SystemTime_Minute() As String
        Get
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            Return System.Convert.ToInt16((st.wMinute)).ToString()
        End Get
        Set(ByVal value As String)
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            ' Convert.ToUInt16 parses the string and throws on negative or too-large numbers. Any
            ' other range check is left to SetSystemTime.
            st.wMinute = System.Convert.ToUInt16(value)
            SetSystemTime(st)
        End Set
    End Property

    Public Shared Property SystemTime_Second() As String
        Get
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            Return System.Convert.ToInt16((st.wSecond)).ToString()
        End Get
        Set(ByVal value As String)
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            st.wSecond = System.Convert.ToUInt16(value)
            SetSystemTime(st)
        End Set
    End Property

    Public Shared Property SystemDate_Day() As String
        Get
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            ' This is the UTC day, which can differ from the local day near midnight, and the same
            ' holds for month and year.
            Return System.Convert.ToInt16(st.wDay).ToString()
        End Get
        Set(ByVal value As String)
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            st.wDay = System.Convert.ToUInt16(value)
            SetSystemTime(st)
        End Set
    End Property

    Public Shared Property SystemDate_Month() As String
        Get
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            Return System.Convert.ToInt16(st.wMonth).ToString()
        End Get
        Set(ByVal value As String)
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            st.wMonth = System.Convert.ToUInt16(value)
            SetSystemTime(st)
        End Set
    End Property

    Public Shared Property SystemDate_Year() As String
        Get
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            Return System.Convert.ToInt16(st.wYear).ToString()
        End Get
        Set(ByVal value As String)
            Dim st As SYSTEMTIME = New SYSTEMTIME()
            GetSystemTime(st)
            ' Setting a field alone can produce a date that does not exist, such as day 31 in a
            ' shorter month; no combined check is made here.
            st.wYear = System.Convert.ToUInt16(value)
            SetSystemTime(st)
        End Set
    End Property
    
End Class
