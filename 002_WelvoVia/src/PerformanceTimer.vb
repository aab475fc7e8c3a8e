''' <summary>
''' Reads the Windows high-resolution performance counter through kernel32 and turns its count into
''' seconds. The constructor stores the counter frequency in TicksPerSec, which GetSeconds divides
''' by, so setting TicksPerSec later changes the scale of every result.
''' </summary>
Public Class PerformanceTimer
    Public Structure LARGE_INTEGER
        Dim lowpart As Long
        Dim highpart As Long
    End Structure
    Declare Function QueryPerformanceFrequency Lib "kernel32" (ByRef lpFrequency As LARGE_INTEGER) As Long
    Declare Function QueryPerformanceCounter Lib "Kernel32" (ByRef lpPerformanceCount As LARGE_INTEGER) As Long
    Private mTicksPerSec As Long
    Property TicksPerSec() As Long
        Get
            TicksPerSec = mTicksPerSec
        End Get
        Set(ByVal Value As Long)
            mTicksPerSec = Value
        End Set
    End Property
    Private LargeInt As LARGE_INTEGER
    Function GetTimer() As Long
        QueryPerformanceCounter(LargeInt)
        GetTimer = LargeInt.lowpart
    End Function
    Function GetSeconds() As Double
        QueryPerformanceCounter(LargeInt)
        ' For example, a count of 30,000,000 at 10,000,000 ticks per second gives 3.0.
        GetSeconds = LargeInt.lowpart / TicksPerSec
    End Function
    Sub New()
        Dim PerfFrequency As LARGE_INTEGER
        QueryPerformanceFrequency(PerfFrequency)
        mTicksPerSec = PerfFrequency.lowpart
    End Sub
End Class
