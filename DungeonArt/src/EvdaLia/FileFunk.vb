' Shared helpers that open a path or address with the desktop's associated handler and find the
' program's folder, returned with a trailing backslash.
Namespace EvdaLia
Public Class FileFunk

    Public Shared Function ShellSomething(ByVal StrPathToSomething As String) As Boolean
        Dim psi As System.Diagnostics.ProcessStartInfo = New System.Diagnostics.ProcessStartInfo(StrPathToSomething)
        ' Mono does not hand a document or an address to the desktop itself, so xdg-open is asked.
        If Environment.OSVersion.Platform = PlatformID.Unix Then psi = New System.Diagnostics.ProcessStartInfo("xdg-open", """" & StrPathToSomething & """")
        Try
            psi.UseShellExecute = True
            System.Diagnostics.Process.Start(psi)
            ' True only when Process.Start returns; any exception it throws yields False.
            ShellSomething = True
        Catch
            ShellSomething = False
        End Try
    End Function

    Public Shared Function AppPath() As String
        Return System.Windows.Forms.Application.StartupPath & "\"
    End Function

    Public Shared Function GetApplicationPath() As String
        ' Uses the folder of the file holding this assembly, which can differ from the startup
        ' folder when the assembly is loaded from elsewhere.
        Return System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.Location) & "\"
    End Function

End Class
End Namespace
