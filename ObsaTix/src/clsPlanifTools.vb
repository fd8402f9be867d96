' Wraps a set of ExecutionProperties that decide whether a scheduled task may run and record its
' last execution. In auto-managed mode, the first constructor's application, section and key name
' a stored XML setting, read through LocalGetSetting or GlobalGetSetting. Every public operation
' reloads it first, and changes are written back. The second constructor keeps the properties only
' in memory, and there the load and save steps do nothing. With AutoUpdateExecDate set, a
' successful IsExecutable check also stamps and saves the current time as the last execution.
Imports System
Imports Microsoft.Win32

Public Class clsPlanifTools

    Private execProp As ExecutionProperties

    Private Sub getObjectProperties()
        If AutoManaged Then
            Dim vStr As String = ""
            If FromLocal Then
                vStr = LocalGetSetting(AppName, Section, Clee, "")
            Else
                vStr = GlobalGetSetting(AppName, Section, Clee, "", Nothing)
            End If
            ' An empty stored value starts from default properties instead of parsing XML.
            If vStr <> "" Then
                execProp = ExecutionProperties.FromXML(vStr)
            Else
                execProp = New ExecutionProperties
            End If
        End If
    End Sub

    Private Sub SaveObjectProperties()
        If AutoManaged Then
            If FromLocal Then
                LocalSaveSetting(AppName, Section, Clee, execProp.ToXML)
            Else
                GlobalSaveSetting(AppName, Section, Clee, execProp.ToXML, Nothing)
            End If
        End If
    End Sub

    Public AutoUpdateExecDate As Boolean = False
    'Auto Managed Params
    Private AppName As String
    Private Section As String
    Private Clee As String
    Private FromLocal As Boolean = False
    Private AutoManaged As Boolean = False

    Public Sub New(ByVal pAppName As String, ByVal pSection As String, ByVal pClee As String, Optional ByVal pFromLocal As Boolean = False, Optional pAutoUpdateExecDate As Boolean = False)
        AutoManaged = True
        AutoUpdateExecDate = pAutoUpdateExecDate
        AppName = pAppName
        Section = pSection
        Clee = pClee
        FromLocal = pFromLocal
    End Sub

    Public Sub New(Optional ByVal execPropParams As ExecutionProperties = Nothing, Optional pAutoUpdateExecDate As Boolean = False)
        AutoUpdateExecDate = pAutoUpdateExecDate
        If execPropParams Is Nothing Then
            execProp = New ExecutionProperties
        Else
            execProp = execPropParams
        End If
    End Sub

    Public Function GetObjectData() As ExecutionProperties
        ' Returns whatever is currently held without reloading; in auto-managed mode it is Nothing
        ' until another member has loaded the settings.
        Return execProp
    End Function

    Public Sub SetLastExecDate(ByVal pLastExec As Date)
        getObjectProperties()
        execProp.LastExecution = pLastExec
        SaveObjectProperties()
    End Sub

    Public Function GetLastExecDate() As Date
        getObjectProperties()
        Return execProp.LastExecution
    End Function

    Public Function ShowParamsWindows() As Boolean
        getObjectProperties()
        Using vfrm As New frmPlanifParams
            vfrm.Prop = execProp
            ' Only an OK result replaces and saves the properties; cancelling leaves the loaded
            ' values and the stored setting untouched.
            If vfrm.ShowDialog() = Windows.Forms.DialogResult.OK Then
                execProp = vfrm.Prop
                SaveObjectProperties()
                Return True
            Else
                Return False
            End If
        End Using
    End Function

    Public Function IsExecutable() As Boolean
        getObjectProperties()
        If execProp.isExecutable() Then
            If AutoUpdateExecDate Then
                ' Stamping here means that checking executability also counts as running, so the
                ' next check compares against this time.
                execProp.LastExecution = Now()
                SaveObjectProperties()
            End If
            Return True
        Else
            Return False
        End If
    End Function

    Public Overrides Function ToString() As String
        getObjectProperties()
        Return execProp.ToString()
    End Function
End Class
