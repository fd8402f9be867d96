Imports IXVINOR_GeneralServiceSettings.clsGeneralSetting
Imports BeldeLia
Imports B1_AutoPriceLists_Tools

<Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Public Class B1AutoPriceLists
    Inherits System.ServiceProcess.ServiceBase
    Public colAddOns As Collection
    Dim lastInit As DateTime

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        '
        'Service1
        '
        Me.ServiceName = "Service1"

    End Sub

#Region " Windows Form Designer generated code "


    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    Private components As System.ComponentModel.IContainer


    <MTAThread()> _
    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Shared Sub Main()
        Dim ServicesToRun() As System.ServiceProcess.ServiceBase
        ' A single service can run in the one process:
        ServicesToRun = New System.ServiceProcess.ServiceBase() {New B1AutoPriceLists}

        System.ServiceProcess.ServiceBase.Run(ServicesToRun)
    End Sub

#End Region

    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Public WithEvents MonTimer As System.Timers.Timer
    Protected Overrides Sub OnStart(ByVal args() As String)

        Dim rc As String = B1AutoPriceLists_Tools.CheckLicence()
        ' Any answer other than "OK" is logged and then ends the process before the timer exists.
        If rc <> "OK" Then
            B1AutoPriceLists_Tools.logger.AddLog("Impossible de démarrer le service : " & rc, Logger.En_LogDetail.Error)
            End
        End If

        'quitte immédiatement si licence non valide

        MonTimer = New System.Timers.Timer
        ' Interval is in milliseconds: 5000 is 5 seconds.
        MonTimer.Interval = 5000
        MonTimer.Enabled = True
        B1AutoPriceLists_Tools.logger.AddLog("Service démarrer", Logger.En_LogDetail.Information)
    End Sub

    Protected Overrides Sub OnStop()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles MonTimer.Elapsed
        ' Elapsed fires on a thread-pool thread, so the timer is switched off first to keep a slow
        ' update run from overlapping the next tick.
        MonTimer.Enabled = False

        If Not B1PriceLists.DoAllUpdates() Then
            ' On failure the timer stays disabled, so this process runs no further updates and
            ' only the restart request remains.
            ServiceGuardian.RestartMe("B1AutoPriceLists", 60)
            Exit Sub
        End If

        ' Re-enabling restarts the interval, so the next run begins 5 seconds after this one ends,
        ' not on a fixed schedule.
        MonTimer.Enabled = True
    End Sub


End Class


''' <summary>
''' RunInstaller(True) lets the install tool find this class and register the service.
''' </summary>
<System.ComponentModel.RunInstaller(True)> Public Class B1AutoPriceLists_Install
    Inherits System.Configuration.Install.Installer

    'Installer overrides Dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.ServiceProcessInstaller1 = New System.ServiceProcess.ServiceProcessInstaller
        Me.ServiceInstaller1 = New System.ServiceProcess.ServiceInstaller
        '
        'ServiceProcessInstaller1
        '
        Me.ServiceProcessInstaller1.Account = System.ServiceProcess.ServiceAccount.LocalSystem
        Me.ServiceProcessInstaller1.Password = Nothing
        Me.ServiceProcessInstaller1.Username = Nothing
        '
        'ServiceInstaller1
        '
        Me.ServiceInstaller1.ServiceName = "B1AutoPriceLists"
        Me.ServiceInstaller1.StartType = System.ServiceProcess.ServiceStartMode.Automatic
        '
        'B1AutoPriceLists_Install
        '
        Me.Installers.AddRange(New System.Configuration.Install.Installer() {Me.ServiceProcessInstaller1, Me.ServiceInstaller1})

    End Sub
    Friend WithEvents ServiceProcessInstaller1 As System.ServiceProcess.ServiceProcessInstaller
    Friend WithEvents ServiceInstaller1 As System.ServiceProcess.ServiceInstaller

    Public Sub New()
        MyBase.New()

        'This call is required by the Component Designer.
        InitializeComponent()

    End Sub

End Class
