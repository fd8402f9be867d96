' Relaunches this executable with a service name and delay, then exits. Main waits out that delay
' and starts the service via the net command if it is stopped.
Imports System.ServiceProcess
Imports System.Threading
Public Module ServiceGuardian

    Public Sub RestartMe(ByVal ServName As String, Optional ByVal pDelaySecond As Integer = 120)
        Try
            Process.Start(My.Application.Info.DirectoryPath & "\BeldeLia.exe", ServName & " " & pDelaySecond.ToString)
        Catch ex As Exception
        End Try
        ' Runs whether or not the relaunch succeeded, so the current process always ends with code
        ' -1.
        Environment.Exit(-1)
    End Sub

    Sub Main(ByVal args As String())

        Dim pServName As String
        Dim pDelaySecond As Integer
        Try
            pServName = args(0)
        Catch
            Exit Sub
        End Try

        Try
            ' A missing or non-numeric second argument throws, so the delay falls back to 120
            ' seconds.
            pDelaySecond = args(1)
        Catch ex As Exception
            pDelaySecond = 120
        End Try

        Try

            Dim pEndTime As DateTime = Now.AddSeconds(pDelaySecond)
            ' Checks the deadline once per second, so the wait may overshoot by up to one second.
            Do Until pEndTime <= Now
                Thread.Sleep(1000)
            Loop

            Dim MyServiceController As New ServiceController(pServName)
            If MyServiceController.Status = ServiceProcess.ServiceControllerStatus.Stopped Then
                Process.Start("Net", "start " & pServName)
                Thread.Sleep(5000)
            End If

        Catch ex As Exception
        End Try
    End Sub
End Module
