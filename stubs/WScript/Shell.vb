' Stand-in for the Windows Script Host's WScript.Shell object that CreateObject("WScript.Shell")
' makes: Run runs the command line through the system shell and returns its exit code.
Imports System.Diagnostics
Imports System.Runtime.InteropServices

<ComVisible(True), ProgId("WScript.Shell")>
Public Class Shell
    Public Function Run(ByVal command As String, Optional ByVal windowStyle As Integer = 1, Optional ByVal waitOnReturn As Boolean = False) As Integer
        Dim p As Process = Process.Start(New ProcessStartInfo("/bin/sh", "-c """ & command.Replace("""", "\""") & """") With {.UseShellExecute = False, .CreateNoWindow = windowStyle = 0})
        If Not waitOnReturn Then Return 0
        p.WaitForExit()
        Return p.ExitCode
    End Function
End Class
