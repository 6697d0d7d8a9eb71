''' <summary>
''' Drives the attachment control's viewer through Mostrar, which empties its list and adds one
''' file. It then checks which viewer control becomes visible and what it shows for text, RTF, Word,
''' Excel and image files. It also checks the notice for audio, video, unknown, several or no files.
''' Responder answers the modal save-as windows from a timer so the test thread can continue.
''' </summary>
Public Class VisualizacaoTests

    <Fact>
    Public Sub MostraCadaTipoNoSeuVisualizador()
        Using tela As New Tela("nota.txt")
            Dim dados As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "dados")
            File.WriteAllText(Path.Combine(tela.Pasta, "doc.rtf"), "{\rtf1\ansi {\b Negrito} e normal\par}")
            Dim vermelho As New Bitmap(40, 30)
            Graphics.FromImage(vermelho).Clear(Color.Red)
            vermelho.Save(Path.Combine(tela.Pasta, "foto.png"), Imaging.ImageFormat.Png)
            Dim visor As FileView = tela.Controle.fvExibicao

            ' Tela writes each file's own name as its content, so the text viewer must show
            ' nota.txt.
            Mostrar(visor, Path.Combine(tela.Pasta, "nota.txt"))
            Assert.True(visor.rtbView.Visible)
            Assert.Equal("nota.txt", visor.rtbView.Text)

            Mostrar(visor, Path.Combine(tela.Pasta, "doc.rtf"))
            Assert.True(visor.tcVisualizadorWord.Visible)
            ' Only the RTF's plain text should remain, with the bold markup gone; Trim ignores
            ' surrounding whitespace.
            Assert.Equal("Negrito e normal", visor.tcVisualizadorWord.Text.Trim())

            Mostrar(visor, Path.Combine(dados, "doc.docx"))
            Assert.True(visor.tcVisualizadorWord.Visible)
            Assert.Equal("Texto do documento Word.", visor.tcVisualizadorWord.Text.Trim())

            Mostrar(visor, Path.Combine(dados, "planilha.xls"))
            Assert.True(visor.fpsVisualizadorExcel.Visible)
            Dim planilha As FarPoint.Win.Spread.SheetView = visor.fpsVisualizadorExcel.Sheets(0)
            Assert.True(planilha.Protect)
            Assert.Equal({"Fundo", "Cota"}, {planilha.Rows(0).Cells(0).Value, planilha.Rows(0).Cells(1).Value})
            Assert.Equal("Beta", planilha.Rows(2).Cells(0).Value)

            Mostrar(visor, Path.Combine(tela.Pasta, "foto.png"))
            Assert.True(visor.pcbView.Visible)
            ' The point (20, 15) lies inside the 40 by 30 bitmap, so this confirms that the red
            ' image is the one displayed.
            Assert.Equal(Color.Red.ToArgb(), DirectCast(visor.pcbView.Image, Bitmap).GetPixel(20, 15).ToArgb())

            ' Salvar como sobre um arquivo que já existe, com a substituição confirmada.
            Dim copia As String = Path.Combine(tela.Pasta, "copia.png")
            File.WriteAllText(copia, "antiga")
            visor.EnabledSave = True
            ' PerformClick opens a modal dialog and does not return until it closes. The timer
            ' still ticks inside that modal loop, so every 200 ms Responder first fills and
            ' accepts the save dialog. Because copia.png already exists, it then confirms the
            ' overwrite box.
            Using relogio As New Timer With {.Interval = 200}
                AddHandler relogio.Tick, Sub() Responder(copia)
                relogio.Start()
                visor.mniImageSalvarComo.PerformClick()
            End Using
            ' The copy must match foto.png byte for byte, so the old text contents are gone.
            Assert.Equal(File.ReadAllBytes(Path.Combine(tela.Pasta, "foto.png")), File.ReadAllBytes(copia))
        End Using
    End Sub

    <Fact>
    Public Sub AvisaOQueNaoExibeEVariosArquivos()
        Using tela As New Tela()
            Dim visor As FileView = tela.Controle.fvExibicao
            ' None of these files is created, so the notice is expected from the extension alone.
            Dim avisos As New Dictionary(Of String, String) From {
                {"musica.mp3", "Não é possível exibir arquivo de audio."},
                {"filme.avi", "Não é possível exibir arquivo de vídeo."},
                {"dados.bin", "Não é possível exibir o arquivo."}}
            For Each aviso As KeyValuePair(Of String, String) In avisos
                Mostrar(visor, Path.Combine(tela.Pasta, aviso.Key))
                Assert.True(visor.lblInfo.Visible)
                Assert.Equal(aviso.Value, visor.lblInfo.Text)
            Next

            ' Mostrar left dados.bin in the list, so adding this second file makes the selection
            ' several files.
            visor.AddFileList(Path.Combine(tela.Pasta, "outro.txt"), True)
            Assert.Equal("Vários arquivos selecionados.", visor.lblInfo.Text)
            visor.ClearFilesList()
            Assert.Equal("Nenhum arquivo selecionado.", visor.lblInfo.Text)
            Assert.True(visor.lblInfo.Visible And Not visor.rtbView.Visible)
        End Using
    End Sub

    ' Answers OK to an open message box (the question whether to overwrite), or else fills the
    ' save dialog's file name and saves. The click is posted, so that the timer is free to answer
    ' the next window.
    Private Shared Sub Responder(ByVal nome As String)
        Dim janelas As List(Of Form) = Application.OpenForms.Cast(Of Form)().ToList()
        ' A message box is preferred, so the overwrite question is answered before the save dialog
        ' is looked for; with neither open, the tick does nothing.
        Dim janela As Form = If(janelas.FirstOrDefault(Function(j) j.GetType().Name = "MessageBoxForm"), janelas.FirstOrDefault(Function(j) j.Text = "Salvar imagem como"))
        If janela Is Nothing Then Exit Sub
        Dim controles As New List(Of Control)
        ' A breadth-first walk collects every nested control, since the buttons and the name box
        ' may sit inside child containers.
        Dim pendentes As New Queue(Of Control)({janela})
        While pendentes.Count > 0
            For Each filho As Control In pendentes.Dequeue().Controls
                controles.Add(filho)
                pendentes.Enqueue(filho)
            Next
        End While
        Dim botao As Button = controles.OfType(Of Button)().First(Function(b) b.Text = "OK" OrElse b.Text = "Save")
        ' The file name box is taken to be the combo box level with the Save button.
        If botao.Text = "Save" Then controles.OfType(Of ComboBox)().First(Function(c) c.Top = botao.Top).Text = nome
        botao.BeginInvoke(New MethodInvoker(AddressOf botao.PerformClick))
    End Sub

    Private Shared Sub Mostrar(ByVal visor As FileView, ByVal arquivo As String)
        visor.ClearFilesList()
        visor.AddFileList(arquivo, True)
        ' DoEvents lets the viewer handle pending messages, so its visibility and contents are
        ' settled before the asserts.
        Application.DoEvents()
    End Sub
End Class
