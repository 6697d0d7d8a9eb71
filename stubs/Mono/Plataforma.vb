' Stand-ins for two members that fail under Mono on this system. Compiled into 003, so its code
' reaches them before the framework's own; on Windows they hand on to those.
' - FileIO.FileSystem.DeleteFile(..., SendToRecycleBin): Mono's Visual Basic library deletes the
'   file for good. Here it goes to the freedesktop.org trash, the desktop's recycle bin.
' - Process.Start(file): Mono 6.8 gives up on its open handler once the file itself fails to run
'   ("Access denied"). Here the file is handed to xdg-open, which opens it with its program.
Imports System.IO

Namespace FileIO
    Public Enum UIOption
        OnlyErrorDialogs
    End Enum

    Public Enum RecycleOption
        SendToRecycleBin
    End Enum

    Public NotInheritable Class FileSystem
        Public Shared Sub DeleteFile(ByVal file As String, ByVal showUI As UIOption, ByVal recycle As RecycleOption)
            If Environment.OSVersion.Platform = PlatformID.Win32NT Then
                Microsoft.VisualBasic.FileIO.FileSystem.DeleteFile(file, Microsoft.VisualBasic.FileIO.UIOption.OnlyErrorDialogs, Microsoft.VisualBasic.FileIO.RecycleOption.SendToRecycleBin)
                Return
            End If
            Dim origem As String = Path.GetFullPath(file.Replace("\"c, "/"c))
            Dim dados As String = Environment.GetEnvironmentVariable("XDG_DATA_HOME")
            Dim lixeira As String = Path.Combine(If(String.IsNullOrEmpty(dados), Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.UserProfile), ".local", "share"), dados), "Trash")
            Directory.CreateDirectory(Path.Combine(lixeira, "files"))
            Directory.CreateDirectory(Path.Combine(lixeira, "info"))
            Dim nome As String = Path.GetFileName(origem)
            Dim n As Integer = 1
            While IO.File.Exists(Path.Combine(lixeira, "files", nome)) OrElse IO.File.Exists(Path.Combine(lixeira, "info", nome & ".trashinfo"))
                nome = Path.GetFileNameWithoutExtension(origem) & "." & n & Path.GetExtension(origem)
                n += 1
            End While
            IO.File.WriteAllText(Path.Combine(lixeira, "info", nome & ".trashinfo"), "[Trash Info]" & vbLf & "Path=" & Uri.EscapeUriString(origem) & vbLf & "DeletionDate=" & Now.ToString("yyyy-MM-ddTHH:mm:ss") & vbLf)
            IO.File.Move(origem, Path.Combine(lixeira, "files", nome))
        End Sub
    End Class
End Namespace

Public NotInheritable Class Process
    Public Shared Function Start(ByVal fileName As String) As System.Diagnostics.Process
        If Environment.OSVersion.Platform = PlatformID.Win32NT Then Return System.Diagnostics.Process.Start(fileName)
        Return System.Diagnostics.Process.Start(New System.Diagnostics.ProcessStartInfo("xdg-open", """" & fileName.Replace("\"c, "/"c) & """") With {.UseShellExecute = False})
    End Function
End Class
