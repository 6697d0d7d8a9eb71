' Example for 003: opens the attachments dialog the way its callers do, through
' clsControladordeAnexos.CarregarTela(folder, editable, scan name).
' Usage: Anexos.exe <folder> [True|False] [scan name]
Module Program
    <STAThread>
    Sub Main(ByVal args As String())
        Dim controlador As New Valrilin.Windows.Controles.GerenciarAnexos.clsControladordeAnexos
        controlador.CarregarTela(args(0), args.Length < 2 OrElse Boolean.Parse(args(1)), If(args.Length > 2, args(2), "Digitalizacao"))
    End Sub
End Module
