''' <summary>
''' Opens a modal attachment window set up with the given save folder, edit permission and skin
''' name, and disposes it once the user closes it. Before the window is shown, the scan file name is
''' cleaned by replacing each character from Path.GetInvalidFileNameChars with an empty string.
''' Because that parameter is ByRef, a caller passing its own variable directly gets it changed too.
''' CarregarTela always returns an empty string.
''' </summary>
Public Class clsControladordeAnexos

    Public objtela As frmControlarAnexos

    Public Function CarregarTela(ByVal caminho As String, ByVal Editavel As Boolean, ByVal nomearquivoscaner As String, Optional ByVal Tema As String = "Blue")
        objtela = New frmControlarAnexos
        objtela.UcAnexarArquivos1.PermitirAlteracoes = Editavel
        objtela.UcAnexarArquivos1.Enabled = True
        objtela.UcAnexarArquivos1.ExibirAnexos = True
        objtela.UcAnexarArquivos1.ExibirMenu = True
        objtela.UcAnexarArquivos1.ExibirPrimeiroAnexo = True
        objtela.UcAnexarArquivos1.PathSalvar = caminho
        objtela.Tema.LookAndFeel.SkinName = Tema

        objtela.UcAnexarArquivos1.NomeArqTemp = RemoveCaracteresInvalidos(nomearquivoscaner)

        objtela.ShowDialog()
        objtela.Dispose()
        Return ""
    End Function

    Public Function RemoveCaracteresInvalidos(ByRef NomeArquivo As String) As String
        Dim caracteresInvalidos As Char() = System.IO.Path.GetInvalidFileNameChars

        For Each caracterInvalido As Char In caracteresInvalidos
            NomeArquivo = NomeArquivo.Replace(caracterInvalido.ToString, "")
        Next

        Return NomeArquivo
    End Function


End Class
