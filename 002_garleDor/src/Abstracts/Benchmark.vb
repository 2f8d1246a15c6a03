' Times one operation with a stopwatch, keeping the duration of the latest run and the longest run
' seen so far. Start creates or resets the stopwatch. Stop records the figures and then discards
' it, so each measurement is a Start followed by a Stop. IsRunning and Started read the live
' stopwatch, and GetSystemStateReportItem turns the stored figures into a report node.
Namespace Abstracts

    ''' <summary>
    ''' Keeps track of maximum time spent on this, and total time spent on this
    ''' </summary>
    <Serializable(), System.Runtime.InteropServices.ClassInterface(System.Runtime.InteropServices.ClassInterfaceType.AutoDual), System.Runtime.InteropServices.ComVisible(True)>
    Public NotInheritable Class Benchmark
        Inherits BaseMonitoring

#Region "Private / Public member variables"
        ''' <summary>
        ''' Stop sets this to Nothing and Start recreates it; the other members treat Nothing as not
        ''' running.
        ''' </summary>
        Dim _Stopwatch As New System.Diagnostics.Stopwatch
        ''' <summary>
        ''' Despite the name, each Total value holds only the most recent run: every Stop overwrites
        ''' it rather than adding to it.
        ''' </summary>
        Public Property TotalMilliseconds As Double
        Public Property TotalSeconds As Double
        Public Property TotalMinutes As Double
        Public Property TotalHours As Double
        ''' <summary>
        ''' Max values persist across Start/Stop cycles, so runs of 2 s then 1 s leave MaxSeconds at
        ''' 2 and TotalSeconds at 1.
        ''' </summary>
        Private Property MaxMinutes As Double
        Private Property MaxSeconds As Double
        Private Property MaxMilliseconds As Double
        Private Property LastRecorded As Date
#End Region

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The base parameterless constructor runs first and assigns a new GUID key, which this
        ''' constructor then overwrites.
        ''' </summary>
        Public Sub New(ByVal eUniqueKey As String)
            Me.UniqueKey = eUniqueKey
            Me.Title = eUniqueKey
        End Sub

        Public Sub New(ByVal eUniqueKey As String, ByVal eTitle As String)
            Me.UniqueKey = eUniqueKey
            Me.Title = eTitle
        End Sub

        Public Function Started() As DateTime
            ' Subtracts the elapsed span from the current time to get the start time; when not
            ' running, Nothing yields the default DateTime.
            If (IsRunning) Then
                Return Now.Subtract(_Stopwatch.Elapsed)
            Else
                Return Nothing
            End If
        End Function

#Region "Methods"
        Public Sub Start()
            If _Stopwatch Is Nothing Then
                _Stopwatch = New System.Diagnostics.Stopwatch
            End If
            _Stopwatch.Restart()

        End Sub

        Public Sub [Stop]()
            If _Stopwatch Is Nothing = False Then
                Try

                    _Stopwatch.Stop()
                    Dim t As New TimeSpan(_Stopwatch.Elapsed.Ticks)
                    Me.MaxMinutes = Math.Max(Me.MaxMinutes, t.TotalMinutes)
                    Me.MaxSeconds = Math.Max(Me.MaxSeconds, t.TotalSeconds)
                    Me.MaxMilliseconds = Math.Max(Me.MaxMilliseconds, t.TotalMilliseconds)
                    Me.TotalMilliseconds = t.TotalMilliseconds
                    Me.TotalSeconds = t.TotalSeconds
                    Me.TotalMinutes = t.TotalMinutes
                    Me.TotalHours = t.TotalHours
                    Me.LastRecorded = Now
                Catch
                End Try
                ' Clearing the stopwatch makes a second Stop do nothing and makes IsRunning return
                ' False until the next Start.
                _Stopwatch = Nothing
            End If

        End Sub

        Public Function IsRunning() As Boolean
            Return If(_Stopwatch Is Nothing = False, _Stopwatch.IsRunning, False)
        End Function
#End Region

        Public Overrides Function GetSystemStateReportItem() As SystemStateReportItem
            Dim ss As SystemStateReportItem
            ss = New SystemStateReportItem("Benchmark item")
            ss.Add(New SystemStateReportItem("Title", Me.Title))
            ss.Add(New SystemStateReportItem("Unique Key", Me.UniqueKey))
            ss.Add(New SystemStateReportItem("Last Recorded", Me.LastRecorded))
            ss.Add(New SystemStateReportItem("Seconds", Me.TotalSeconds))
            ss.Add(New SystemStateReportItem("Milliseconds", Me.TotalMilliseconds))
            ss.Add(New SystemStateReportItem("Max Seconds", Me.MaxSeconds))
            ss.Add(New SystemStateReportItem("Max Milliseconds", Me.MaxMilliseconds))


            Return ss

        End Function

    End Class

End Namespace
