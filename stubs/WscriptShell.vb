' Stand-in for Windows' shell object "Wscript.Shell", which does not exist here (no COM).
' CreateObject("Wscript.Shell") finds this class by its ProgId; Run hands its command, the
' address of a device's web page, to the desktop's opener xdg-open (Debian package xdg-utils).
<Runtime.InteropServices.ProgId("Wscript.Shell")>
Public Class WscriptShell
    Public Sub Run(command As String)
        Process.Start("xdg-open", command)
    End Sub
End Class
