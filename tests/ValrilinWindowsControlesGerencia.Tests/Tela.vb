Imports System.Globalization
Imports System.Threading

' The controls share the clipboard and the scanner setting: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' A temporary folder of attachments and the program's own dialog, shown without blocking under
''' Xvfb, with its control on that folder.
''' </summary>
Public NotInheritable Class Tela
    Implements IDisposable

    Public ReadOnly Pasta As String = Path.Combine(Path.GetTempPath(), "anexos-" & Guid.NewGuid().ToString("N"))
    Private ReadOnly _form As New frmControlarAnexos
    Public ReadOnly Controle As ucAnexarArquivos = _form.UcAnexarArquivos1

    Public Sub New(ParamArray arquivos As String())
        Thread.CurrentThread.CurrentCulture = New CultureInfo("pt-BR")
        Directory.CreateDirectory(Pasta)
        For Each arquivo As String In arquivos
            File.WriteAllText(Path.Combine(Pasta, arquivo), arquivo)
        Next
        _form.Show()
        Controle.PathSalvar = Pasta
        Application.DoEvents()
    End Sub

    Public Function Arquivos() As String()
        Return Directory.GetFiles(Pasta).Select(Function(a) Path.GetFileName(a)).OrderBy(Function(a) a).ToArray()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        _form.Dispose()
    End Sub
End Class
