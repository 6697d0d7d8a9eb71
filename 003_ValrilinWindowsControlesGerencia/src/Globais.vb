''' <summary>
''' Formats byte counts as readable sizes and finds file paths that do not collide with existing
''' files. Both size overloads divide by 1024 up to three times, pick b, kb, MB or GB, and format
''' the result with two decimals. The name generators append a growing counter until IO.File.Exists
''' returns false, so the result depends on what is on disk at the moment of the call. TrataPath
''' makes a directory string end with a backslash.
''' </summary>
Module Globais
    Public Function getTamanhoStrFile(ByVal fFile As IO.FileInfo) As String
        Dim unidade As String = ""
        ' For example, 1536 bytes gives "1.50 kb" and 1023 gives "1023.00 b"; values of 1024 GB or
        ' more stay in GB.
        Dim tamanho As Double = fFile.Length
        If tamanho >= 1024 Then
            tamanho = tamanho / 1024
            unidade = "kb"
            If tamanho >= 1024 Then
                tamanho = tamanho / 1024
                unidade = "MB"
                If tamanho >= 1024 Then
                    tamanho = tamanho / 1024
                    unidade = "GB"
                End If
            End If
        Else
            unidade = "b"
        End If
        Return tamanho.ToString("0.00") & " " & unidade
    End Function
    Public Function getTamanhoStrFile(ByVal tFile As Double) As String
        Dim unidade As String
        Dim tamanho As Double = tFile
        If tamanho >= 1024 Then
            tamanho = tamanho / 1024
            unidade = "kb"
            If tamanho >= 1024 Then
                tamanho = tamanho / 1024
                unidade = "MB"
                If tamanho >= 1024 Then
                    tamanho = tamanho / 1024
                    unidade = "GB"
                End If
            End If
        Else
            unidade = "b"
        End If
        Return tamanho.ToString("0.00") & " " & unidade
    End Function
    Public Function geraNameFile(ByVal pathDest As String, ByVal nameFile As String) As String
        Dim x As Long = 1
        Dim pathnovo As String
        Dim arqNovo As String
        If pathDest.Substring(pathDest.Length - 1, 1) = "\" Then
            arqNovo = pathDest & nameFile
            pathnovo = pathDest.Substring(0, pathDest.Length - 1)
        Else
            arqNovo = pathDest & "\" & nameFile
            pathnovo = pathDest
        End If
        Do While IO.File.Exists(arqNovo)
            ' The counter goes between the base name and the extension, so "a.txt" is tried as
            ' "a1.txt", then "a2.txt", and so on.
            arqNovo = IO.Path.GetFileNameWithoutExtension(nameFile) & x.ToString & IO.Path.GetExtension(nameFile)
            arqNovo = pathnovo & "\" & arqNovo
            x += 1
        Loop
        Return arqNovo
    End Function
    Public Function geraNameFile(ByVal NameFile As String) As String
        Dim ffile As New IO.FileInfo(NameFile)
        Dim path As String = ffile.DirectoryName
        Dim nome As String = NameFile
        Dim x As Long = 1
        ' ".jpg" is added to the full name, so "c:\x\foto" becomes "c:\x\foto.jpg"; on a
        ' collision, ffile.Name (without ".jpg") takes the counter, giving "c:\x\foto1.jpg".
        nome += ".jpg"
        Do While IO.File.Exists(nome)
            nome = ffile.Name & x.ToString & IO.Path.GetExtension(nome)
            nome = path & "\" & nome
            x += 1
        Loop
        Return nome
    End Function
    Public Function TrataPath(ByVal str As String) As String
        ' Inputs of zero or one character return an empty string.
        If str.Length <= 1 Then
            Return ""
        End If
        If str.Substring(str.Length - 1, 1) <> "\" Then
            Return str & "\"
        End If
        Return str
    End Function
End Module
