''' <summary>
''' Checks the scan call and the control's scan command against the image named by the
''' WIA_SCANNER_IMAGEM environment variable, which each test sets before scanning. The constructor
''' writes a fresh 30 by 20 blue PNG to a unique temp path, so the expected size is known. Dispose
''' clears the variable after each test so no later test inherits it.
''' </summary>
Public Class EscanearTests
    Implements IDisposable

    Private ReadOnly imagem As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".png")

    Public Sub New()
        Dim papel As New Bitmap(30, 20)
        Graphics.FromImage(papel).Clear(Color.Blue)
        papel.Save(imagem, Imaging.ImageFormat.Png)
    End Sub

    <Fact>
    Public Sub EscaneiaComScannerEFalhaSemEle()
        Environment.SetEnvironmentVariable("WIA_SCANNER_IMAGEM", imagem)
        Assert.Equal(New Size(30, 20), New clsEscanear().Escanear().Size)

        Environment.SetEnvironmentVariable("WIA_SCANNER_IMAGEM", Path.Combine(Path.GetTempPath(), "cancelado.png"))
        Assert.Equal("Ação Cancelada", Assert.ThrowsAny(Of Exception)(Sub() Call New clsEscanear().Escanear()).Message)

        Environment.SetEnvironmentVariable("WIA_SCANNER_IMAGEM", Nothing)
        Assert.Equal("Nenhum scanner disponível foi encontrado.", Assert.Throws(Of ApplicationException)(Sub() Call New clsEscanear().Escanear()).Message)
    End Sub

    <Fact>
    Public Sub SalvaJpgNumeradoQuandoONomeEstaTomado()
        Environment.SetEnvironmentVariable("WIA_SCANNER_IMAGEM", imagem)
        Using tela As New Tela()
            ' Recibo.jpg already exists, so scanning under the name Recibo must choose the next
            ' numbered name, Recibo1.jpg, and leave the original file in place.
            Image.FromFile(imagem).Save(Path.Combine(tela.Pasta, "Recibo.jpg"), Imaging.ImageFormat.Jpeg)
            tela.Controle.NomeArqTemp = "Recibo"
            tela.Controle.tsmiEscanear.PerformClick()

            Assert.Equal({"Recibo.jpg", "Recibo1.jpg"}, tela.Arquivos())
            Using salvo As Image = Image.FromFile(Path.Combine(tela.Pasta, "Recibo1.jpg"))
                Assert.Equal(Imaging.ImageFormat.Jpeg, salvo.RawFormat)
                Assert.Equal(New Size(30, 20), salvo.Size)
            End Using
        End Using
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("WIA_SCANNER_IMAGEM", Nothing)
    End Sub
End Class
