' Sends raw text lines straight to a printer or port path through a Win32 file handle, bypassing
' the print spooler API. Calls must go StartWrite, then any number of Write, then EndWrite. The
' handle, stream and writer live in instance fields between those calls.
Imports System
Imports System.IO
Imports Microsoft.Win32
Imports Microsoft.Win32.SafeHandles
Public Class DirectPrint

    Public Structure SECURITY_ATTRIBUTES
        Private nLength As Integer
        Private lpSecurityDescriptor As Integer
        Private bInheritHandle As Integer
    End Structure


    Private Declare Function CloseHandle Lib "kernel32" _
         (ByVal hObject As Integer) As Integer

    Private Declare Function CreateFile Lib "kernel32" _
       Alias "CreateFileA" _
            (ByVal lpFileName As String,
             ByVal dwDesiredAccess As Integer,
             ByVal dwShareMode As Integer,
             ByRef lpSecurityAttributes As SECURITY_ATTRIBUTES,
             ByVal dwCreationDisposition As Integer,
             ByVal dwFlagsAndAttributes As Integer,
             ByVal hTemplateFile As Integer) As Integer

    Const GENERIC_WRITE As Integer = &H40000000
    Const OPEN_EXISTING As Integer = 3
    Const FILE_SHARE_WRITE As Integer = 2

    Private _fileWriter As StreamWriter
    Private _outFile As FileStream
    Private _hPort As Integer

    Public Sub StartWrite(ByVal printerPath As String)
        Dim sa As SECURITY_ATTRIBUTES
        ' The zeroed SECURITY_ATTRIBUTES requests default security; OPEN_EXISTING means the port
        ' or printer share must already exist.
        _hPort = CreateFile(printerPath, GENERIC_WRITE, FILE_SHARE_WRITE, sa, OPEN_EXISTING, 0, 0)
        If _hPort = -1 Then
            ' Built right after the failed call so it captures that call's Win32 error code as the
            ' inner exception.
            Dim openError As New System.ComponentModel.Win32Exception()
            _hPort = 0
            Throw New IOException("Impossible d'ouvrir le port d'impression " & printerPath & ".", openError)
        End If
        Dim fHandle As New IntPtr(_hPort)
        ' The SafeFileHandle does not own the handle, so closing the stream leaves it open and
        ' EndWrite must release it with CloseHandle.
        _outFile = New FileStream(New SafeFileHandle(fHandle, False), FileAccess.Write)
        _fileWriter = New StreamWriter(_outFile)
    End Sub

    Public Sub Write(ByVal rawLine As String)
        ' WriteLine appends the platform newline (CR+LF on Windows) after each line.
        _fileWriter.WriteLine(rawLine)
    End Sub
    Public Sub EndWrite()
        _fileWriter.Flush()
        _fileWriter.Close()
        _outFile.Close()
        CloseHandle(_hPort)
    End Sub
End Class
