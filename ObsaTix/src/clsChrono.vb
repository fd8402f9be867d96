''' <summary>
''' Measures elapsed time in ticks from Start to Stop, or to the current moment while it is still
''' running. AutoReset turns each read of Value into a lap timer by restarting the clock.
''' </summary>
Public Class clsChrono

    Private _StartTime, _StopTime As Date
    Private _AutoReset As Boolean = False

    Public Sub New(Optional ByVal pAutoStart As Boolean = False, Optional pAutoReset As Boolean = False)
        AutoReset = pAutoReset
        If pAutoStart Then
            Start()
        End If
    End Sub

    Public Sub Start()
        _StartTime = Date.Now
        _StopTime = _StartTime
    End Sub

    Public Sub [Stop]()
        _StopTime = Now()
    End Sub

    Public ReadOnly Property Value() As Long
        Get
            Dim vNow As Date = Date.Now
            ' Start sets both times equal, and that equality marks the clock as running; a Stop at
            ' the same tick would read as still running.
            If _StopTime <> _StartTime Then
                vNow = _StopTime
            End If
            Dim Diff As Long = vNow.Ticks - _StartTime.Ticks
            If _AutoReset Then
                Start()
            End If
            Return Diff
        End Get
    End Property

    Public ReadOnly Property ValueSeconds() As Double
        Get
            Dim vV As Long = Value
            ' Ticks are 100 ns, so 12,345,678 ticks becomes 1.2345678 s, rounded to 1.23.
            Return Math.Round(vV / 10 ^ 7, 2)
        End Get
    End Property

    Public ReadOnly Property StartTime() As Date
        Get
            Return _StartTime
        End Get
    End Property

    Public ReadOnly Property StopTime() As Date
        Get
            Return _StopTime
        End Get
    End Property

    Public Overrides Function ToString() As String
        ' Stops the clock before formatting, so printing it freezes the measurement.
        [Stop]()
        Return _StartTime.ToString & " -> " & _StopTime.ToString & " = " & ValueSeconds.ToString & " secs"
    End Function

    Public Property AutoReset() As Boolean
        Get
            Return _AutoReset
        End Get
        Set(ByVal Value As Boolean)
            _AutoReset = Value
        End Set
    End Property
End Class
