Imports System.Windows.Forms

''' <summary>Outils WinForms : suspension du dessin d'un contrôle pendant une mise à jour massive.</summary>
Public Class WinFormsTools

    Private Declare Auto Function SendMessage Lib "user32" (hWnd As IntPtr, msg As Integer, wParam As IntPtr, lParam As IntPtr) As IntPtr
    Private Const WM_SETREDRAW As Integer = 11
    ' Hors Windows (Mono) il n'y a pas de user32 : seule la mise en page est suspendue.
    Private Shared ReadOnly SurWindows As Boolean = Environment.OSVersion.Platform = PlatformID.Win32NT

    Public Shared Sub SuspendDrawing(pControl As Control)
        If SurWindows Then SendMessage(pControl.Handle, WM_SETREDRAW, IntPtr.Zero, IntPtr.Zero) Else pControl.SuspendLayout()
    End Sub

    Public Shared Sub ResumeDrawing(pControl As Control)
        If SurWindows Then SendMessage(pControl.Handle, WM_SETREDRAW, New IntPtr(1), IntPtr.Zero) Else pControl.ResumeLayout()
        pControl.Refresh()
    End Sub
End Class
