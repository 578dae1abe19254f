''' <summary>
''' Stand-in for the Windows shell's opening of a document or a link (ShellExecute), which
''' Process.Start does for a file that is not a program. Mono here can only start programs: it fails
''' on a help file, a web address or a mail link. This class, in the global namespace, is found
''' before the System.Diagnostics import, and hands the file or link to the desktop (xdg-open).
''' </summary>
Public NotInheritable Class Process
    Public Shared Function Start(ByVal startInfo As ProcessStartInfo) As System.Diagnostics.Process
        ' A path comes in Windows' terms; a link (http:, mailto:) as it is.
        Dim file As String = If(startInfo.FileName.Contains(":"), startInfo.FileName, startInfo.FileName.Replace("\"c, "/"c))
        ' As with the shell, a file that isn't there fails (error 2, file not found).
        If Not file.Contains(":") AndAlso Not IO.File.Exists(file) Then Throw New System.ComponentModel.Win32Exception(2)
        Return System.Diagnostics.Process.Start(New ProcessStartInfo("xdg-open", """" & file & """") With {.UseShellExecute = False})
    End Function

    Public Shared Function Start(ByVal fileName As String) As System.Diagnostics.Process
        Return Start(New ProcessStartInfo(fileName))
    End Function
End Class
