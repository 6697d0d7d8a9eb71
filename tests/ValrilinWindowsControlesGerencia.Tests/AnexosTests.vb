''' <summary>
''' These tests drive the attachments control through the same events a user causes: PerformClick on
''' menu items, clipboard contents, and the protected OnDragDrop and OnAfterLabelEdit, which are
''' called by reflection. Most tests work through a Tela and use its Pasta as the folder whose files
''' are checked. The checks cover file sizes and selection details, numbering when a name is taken,
''' the lock that PermitirAlteracoes = False puts on changes, and the links between the view
''' controls and the split panels. The first test opens the whole dialog through the controller
''' instead.
''' </summary>
Public Class AnexosTests

    <Fact>
    Public Sub CarregarTelaAbreODialogoNaPastaQueCria()
        Dim pasta As String = Path.Combine(Path.GetTempPath(), "anexos-" & Guid.NewGuid().ToString("N"))
        Dim controlador As New clsControladordeAnexos
        ' A Windows Forms timer ticks on the UI thread only while messages are pumped, so the
        ' handler reads the dialog's state while CarregarTela still has it open, and then closes
        ' it.
        Dim relogio As New Timer With {.Interval = 300}
        Dim visto As String = Nothing
        AddHandler relogio.Tick, Sub()
                                     relogio.Stop()
                                     Dim controle As ucAnexarArquivos = controlador.objtela.UcAnexarArquivos1
                                     ' The six values are joined with | so that one comparison
                                     ' checks them all. If the tick never runs, visto stays
                                     ' Nothing and the last assert fails.
                                     visto = String.Join("|", controlador.objtela.Visible, controle.PathSalvar, controle.NomeArqTemp, controle.PermitirAlteracoes, controle.nbiColar.Enabled, controle.chkVisualizar.Checked)
                                     controlador.objtela.Close()
                                 End Sub
        relogio.Start()

        ' The folder has a fresh GUID name, so it does not exist beforehand. The scan name
        ' "Recibo/01" is expected back as NomeArqTemp "Recibo01", with the slash removed.
        Assert.Equal("", controlador.CarregarTela(pasta, False, "Recibo/01"))
        Assert.True(Directory.Exists(pasta))
        Assert.Equal(String.Join("|", True, pasta, "Recibo01", False, False, True), visto)
    End Sub

    <Fact>
    Public Sub ListaArquivosComTamanhoEDetalhesDoSelecionado()
        Using tela As New Tela("a.txt", "b.txt")
            ' The sizes are written before PathSalvar is set, and setting it fills the list. 2048
            ' / 1024 shows as "2,00 KB" in subitem 2, the size column.
            File.WriteAllBytes(Path.Combine(tela.Pasta, "a.txt"), New Byte(2047) {})
            File.WriteAllBytes(Path.Combine(tela.Pasta, "b.txt"), New Byte(1023) {})
            tela.Controle.PathSalvar = tela.Pasta
            Dim lista As ListView = tela.Controle.lvwFiles

            Assert.Equal({"a.txt", "b.txt"}, lista.Items.Cast(Of ListViewItem).Select(Function(i) i.Text).OrderBy(Function(t) t))
            Assert.Equal("2,00 KB", lista.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "a.txt").SubItems(2).Text)
            ' After loading, the first item is selected, and its name and its upper-case extension
            ' fill the detail labels.
            Assert.Equal({0}, lista.SelectedIndices.Cast(Of Integer))
            Assert.Equal(lista.Items(0).Text, tela.Controle.lblNomeArquivo.Text)
            Assert.Equal("TXT", tela.Controle.lblTipoArquivo.Text)

            ' Selecting the second item as well switches the labels to the several-files text and
            ' adds up the sizes: 2048 + 1024 = 3072 bytes, shown as "3,00 KB".
            lista.Items(1).Selected = True
            Application.DoEvents()
            Assert.Equal("Vários arquivos", tela.Controle.lblNomeArquivo.Text)
            Assert.Equal("3,00 KB", tela.Controle.lblTamanhoArquivo.Text)
            Assert.Equal("Vários arquivos selecionados.", tela.Controle.fvExibicao.lblInfo.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ColaESoltaTextoEArquivosComNomeNumeradoQuandoTomado()
        Using tela As New Tela()
            Clipboard.SetText("Olá, anexo")
            ' The first paste takes Texto.txt. The second finds that name taken and writes
            ' Texto1.txt, whose content is then checked.
            tela.Controle.tsmiColar.PerformClick()
            tela.Controle.tsmiColar.PerformClick()
            Assert.Equal("Olá, anexo", File.ReadAllText(Path.Combine(tela.Pasta, "Texto1.txt"), Text.Encoding.UTF8))

            Dim origem As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".pdf")
            File.WriteAllText(origem, "pdf")
            Dim lista As New Specialized.StringCollection
            lista.Add(origem)
            Clipboard.SetFileDropList(lista)
            tela.Controle.tsmiColar.PerformClick()
            tela.Controle.tsmiColar.PerformClick()
            Dim nome As String = Path.GetFileNameWithoutExtension(origem)

            Dim soltar As New DataObject(DataFormats.Text, "texto solto")
            ' OnDragDrop is protected, so it is reached by reflection. The dropped text takes the
            ' next free number, Texto2.txt, after Texto.txt and Texto1.txt.
            GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela.Controle.lvwFiles, {New DragEventArgs(soltar, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Assert.Equal("texto solto", File.ReadAllText(Path.Combine(tela.Pasta, "Texto2.txt")))

            Assert.Equal({"Texto.txt", "Texto1.txt", "Texto2.txt", nome & ".pdf", nome & "1.pdf"}.OrderBy(Function(a) a), tela.Arquivos())
            Assert.Equal(5, tela.Controle.lvwFiles.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub RenomeiaPelaListaNumerandoNomeTomado()
        Using tela As New Tela("a.txt", "b.txt")
            Renomear(tela, "a.txt", "c.txt")
            ' The first rename already took c.txt, so the second rename gets c1.txt.
            Renomear(tela, "b.txt", "c.txt")
            Assert.Equal({"c.txt", "c1.txt"}, tela.Arquivos())
        End Using
    End Sub

    <Fact>
    Public Sub BloqueiaAlteracoesSemPermissao()
        Using tela As New Tela("a.txt")
            tela.Controle.PermitirAlteracoes = False

            ' With changes forbidden, each command checked here that adds, cuts, deletes, pastes
            ' or scans is disabled on both menus, while opening and copying stay enabled.
            Assert.False(tela.Controle.tsmiColar.Enabled Or tela.Controle.tsmiRecortar.Enabled Or tela.Controle.tsmDeletar.Enabled Or tela.Controle.tsmiEscanear.Enabled)
            Assert.False(tela.Controle.nbiColar.Enabled Or tela.Controle.nbiRecortar.Enabled Or tela.Controle.nbiExcluir.Enabled Or tela.Controle.nbiEscanear.Enabled Or tela.Controle.nbiAdicionar.Enabled)
            Assert.True(tela.Controle.tsmiCopiar.Enabled And tela.Controle.nbiAbrir.Enabled And tela.Controle.nbiCopiar.Enabled)

            ' A rename and a text drop are still attempted here, and the folder must keep only
            ' a.txt.
            Renomear(tela, "a.txt", "b.txt")
            Dim soltar As New DataObject(DataFormats.Text, "texto solto")
            GetType(Control).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(tela.Controle.lvwFiles, {New DragEventArgs(soltar, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)})
            Assert.Equal({"a.txt"}, tela.Arquivos())
        End Using
    End Sub

    <Fact>
    Public Sub ModoDeExibicaoEPaineisAcompanhamOsControles()
        Using tela As New Tela("a.txt")
            Dim modos As New Dictionary(Of String, View) From {{"Detalhes", View.Details}, {"Ícones grandes", View.LargeIcon}, {"Ícones pequenos", View.SmallIcon}, {"Lista", View.List}}
            For Each modo As KeyValuePair(Of String, View) In modos
                tela.Controle.cboModoExibicao.SelectedItem = modo.Key
                Assert.Equal(modo.Value, tela.Controle.lvwFiles.View)
            Next

            ' Unchecking chkVisualizarMenu leaves only Panel2 of sccMenu visible and unchecks
            ' tsmiExibirMenu.
            tela.Controle.chkVisualizarMenu.Checked = False
            Assert.Equal(DevExpress.XtraEditors.SplitPanelVisibility.Panel2, tela.Controle.sccMenu.PanelVisibility)
            Assert.False(tela.Controle.tsmiExibirMenu.Checked)
            ' The preview's menu item and check box are kept in step the same way, and setting
            ' ExibirMenu to True afterwards brings back both panels and both checks.
            tela.Controle.tsmiVisualizarAnexos.PerformClick()
            Assert.Equal(DevExpress.XtraEditors.SplitPanelVisibility.Panel2, tela.Controle.sccArquivos.PanelVisibility)
            Assert.False(tela.Controle.chkVisualizar.Checked)
            tela.Controle.ExibirMenu = True
            Assert.Equal(DevExpress.XtraEditors.SplitPanelVisibility.Both, tela.Controle.sccMenu.PanelVisibility)
            Assert.True(tela.Controle.chkVisualizarMenu.Checked And tela.Controle.tsmiExibirMenu.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub GeraNomeNumeradoQuandoTomado()
        Using tela As New Tela("a.txt", "a1.txt", "scan.jpg")
            ' a.txt and a1.txt exist, so the next free number is 2. A folder ending in a backslash
            ' gets no second separator. With one argument, "/scan" is expected as "\scan" with
            ' .jpg added, and because scan.jpg is taken the result is scan1.jpg.
            Assert.Equal(tela.Pasta & "\a2.txt", geraNameFile(tela.Pasta, "a.txt"))
            Assert.Equal(tela.Pasta & "\b.txt", geraNameFile(tela.Pasta & "\", "b.txt"))
            Assert.Equal(tela.Pasta & "\scan1.jpg", geraNameFile(tela.Pasta & "/scan"))
        End Using
    End Sub

    ' Edits an item's label as the user does, through the list's AfterLabelEdit.
    Private Shared Sub Renomear(ByVal tela As Tela, ByVal nome As String, ByVal novo As String)
        Dim lista As ListView = tela.Controle.lvwFiles
        Dim indice As Integer = lista.Items.Cast(Of ListViewItem).First(Function(i) i.Text = nome).Index
        ' A non-null label in LabelEditEventArgs stands for an accepted edit. A null label would
        ' stand for a cancelled one.
        GetType(ListView).GetMethod("OnAfterLabelEdit", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(lista, {New LabelEditEventArgs(indice, novo)})
    End Sub
End Class
