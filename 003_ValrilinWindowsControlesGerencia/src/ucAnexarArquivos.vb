' Manages the attachment files kept in a single folder (PathSalvar) through a WinForms user
' control. It lists each file with its modification time, size and an icon, and previews the
' selected files in fvExibicao. It can add, paste, drop, scan, copy out, move out, rename, delete
' and open files. Every toolbar and navbar handler runs one file operation and then calls
' CarregarArquivos, which rebuilds the list from the folder. Drag-and-drop puts the dragged data
' on the clipboard and reuses the paste routine. PermitirAlteracoes is checked inside each
' changing operation and also enables or disables the matching menu items.
Imports System.IO
Imports DevExpress.XtraNavBar.NavBarItem
Imports System.IO.Path
Imports Valrilin.Windows.Controles.GerenciarAnexos.Globais

''' <summary>
''' Every operation builds a file path as PathSalvar plus a backslash plus the list item's text, so
''' an item's text must match a file name in that folder. CarregarArquivos keeps the two in step by
''' rebuilding the list from disk.
''' </summary>
Public Class ucAnexarArquivos

#Region " DECLARAÇÕES "

    ''' <summary>
    ''' An empty value means no folder is set; CarregarArquivos then returns without touching the
    ''' list.
    ''' </summary>
    Private _PathSalvar As String = ""
    Private _PermitirAlteracoes As Boolean = True
    ''' <summary>
    ''' Read after each reload: when true and the folder has files, the first item is selected,
    ''' which fills the detail labels and the preview.
    ''' </summary>
    Private _ExibirPrimeiroAnexo As Boolean = True
    ''' <summary>
    ''' Used only by EscanearArquivo, as the name for the scanned image inside PathSalvar.
    ''' </summary>
    Private _NomeArqTemp As String = ""

#End Region

#Region " PROPRIEDADES "

    ''' <summary>
    ''' Propriedade que define o caminho onde os arquivos serão gerenciados
    ''' </summary>
    ''' <value>Path onde o anexos serão armazenados</value>
    ''' <returns>Path onde o anexos estão armazenados</returns>
    Public Property PathSalvar() As String
        Get
            Return Me._PathSalvar
        End Get
        Set(ByVal value As String)
            Me._PathSalvar = value
            ' An empty value only stores the path and leaves the current list as it is. Any other
            ' value clears the preview and reloads the list, creating the folder if it does not
            ' exist.
            If Not value.Equals("") Then
                fvExibicao.ClearFilesList()
                CarregarArquivos()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Propriedade que define o nome do arquivo temporário
    ''' </summary>
    ''' <value>Nome do arquivo temporário</value>
    ''' <returns>Nome do arquivo temporário</returns>
    Public Property NomeArqTemp() As String
        Get
            Return Me._NomeArqTemp
        End Get
        Set(ByVal value As String)
            Me._NomeArqTemp = value
        End Set
    End Property

    ''' <summary>
    ''' Indica se o primeiro anexo da lista será utilizado como padrão para visualização
    ''' </summary>
    ''' <value>Status do padrão para visualização</value>
    ''' <returns>Status do primeiro anexo como padrão para visualização</returns>
    Public Property ExibirPrimeiroAnexo() As Boolean
        Get
            Return Me._ExibirPrimeiroAnexo
        End Get
        Set(ByVal value As Boolean)
            Me._ExibirPrimeiroAnexo = value
        End Set
    End Property

    ''' <summary>
    ''' Altera a exibição do menu
    ''' </summary>
    ''' <value>Ativar/Desativar exibição do menu</value>
    ''' <returns>Status da exibição do menu</returns>
    Public Property ExibirMenu() As Boolean
        Get
            ' The menu state is not kept in a field; the checkbox itself holds it.
            Return chkVisualizarMenu.Checked
        End Get
        Set(ByVal value As Boolean)
            ' ExibicaoMenu changes the split panel and syncs both the checkbox and the menu item.
            ' The checkbox's CheckedChanged calls back here only when the value actually changes,
            ' so the calls do not loop.
            ExibicaoMenu(value)
        End Set
    End Property

    ''' <summary>
    ''' Altera a exibição dos anexos
    ''' </summary>
    ''' <value>Ativar/Desativar exibição dos anexos</value>
    ''' <returns>Status da exibição dos anexos</returns>
    Public Property ExibirAnexos() As Boolean
        Get
            ' Like ExibirMenu, the preview state is read from the checkbox rather than from a
            ' field.
            Return chkVisualizar.Checked
        End Get
        Set(ByVal value As Boolean)
            ExibicaoAnexos(value)
        End Set
    End Property

    ''' <summary>
    ''' Indica se o usuário pode manipular os arquivos
    ''' </summary>
    ''' <value>Ativar/Desativar permissão para alterar anexos</value>
    ''' <returns>Status da permissão de alterações</returns>
    Public Property PermitirAlteracoes() As Boolean
        Get
            Return Me._PermitirAlteracoes
        End Get
        Set(ByVal value As Boolean)
            Me._PermitirAlteracoes = value
            ' Applies the new permission to the menu items at once, as well as storing it for the
            ' checks inside each operation.
            PermiteAlteracoes()
        End Set
    End Property

#End Region

#Region " FUNÇÕES "

    ''' <summary>
    ''' Adiciona um arquivo no diretório configurado
    ''' </summary>
    Private Sub AdicionarArquivo()
        ' Returns silently in read-only mode, even though PermiteAlteracoes also disables the
        ' button.
        If PermitirAlteracoes = False Then Exit Sub

        If ofdControle.ShowDialog() = DialogResult.OK Then
            Try
                Dim arquivos() As String = ofdControle.FileNames
                Dim nomeArquivo As String

                ' The loop stops at the first failure. Files copied before it stay in the folder
                ' and the rest are skipped. The two-argument File.Copy throws if a file with the
                ' same name already exists, so a duplicate name also ends the loop.
                For i As Integer = 0 To arquivos.Length - 1
                    nomeArquivo = arquivos(i)
                    Dim fil As New IO.FileInfo(nomeArquivo)
                    ' Keeps the source file's own name, unlike the paste and drop path, which
                    ' passes the name through geraNameFile.
                    File.Copy(fil.FullName, PathSalvar + "\" + fil.Name)
                Next
            Catch ex As Exception
                MsgBox("Não foi possível anexar um ou mais arquivos selecionados." + ex.Message, MsgBoxStyle.Critical, "Erro")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Abre um arquivo no sistema
    ''' </summary>
    Private Sub AbrirArquivo()
        If lvwFiles.SelectedItems.Count = 0 Then Exit Sub

        ' Opening more than one file asks for confirmation first; answering No cancels all of
        ' them.
        If lvwFiles.SelectedItems.Count > 1 AndAlso MsgBox("Abrir " + lvwFiles.SelectedItems.Count.ToString + " arquivos de uma só vez poderá causar lentidão em seu computador. Deseja continuar?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        Try
            For Each Item As ListViewItem In lvwFiles.SelectedItems
                ' Process.Start with a document path opens it in the program associated with its
                ' extension. One failure ends the loop, so the files after it are not opened.
                Process.Start(PathSalvar + "\" + Item.Text)
            Next
        Catch ex As Exception
            MsgBox("Ocorreu um erro ao abrir um ou mais arquivos selecionados: " + ex.Message, MsgBoxStyle.Critical, "Erro")
        End Try
    End Sub

    ''' <summary>
    ''' Cola um(a) figura/texto/arquivo copiados/recortados
    ''' </summary>
    Private Sub ColarArquivo()
        If PermitirAlteracoes = False Then Exit Sub

        Try
            ' The clipboard formats are tried in a fixed order: bitmap, then text, then file list.
            ' Only the first one present is pasted.
            If Not Clipboard.GetData(DataFormats.Bitmap) Is Nothing Then
                Dim imgFigura As Image = Clipboard.GetImage
                ' A pasted image is always saved as JPEG under a name derived from "Imagem.jpg",
                ' whatever format it had on the clipboard.
                imgFigura.Save(geraNameFile(PathSalvar, "Imagem.jpg").Replace("\", DirectorySeparatorChar), Imaging.ImageFormat.Jpeg)
                imgFigura.Dispose()
            ElseIf Not Clipboard.GetData(DataFormats.Text) Is Nothing Then
                ' Text is written as UTF-8 to a file whose name is derived from "Texto.txt".
                System.IO.File.WriteAllText(geraNameFile(PathSalvar, "Texto.txt"), Clipboard.GetText, System.Text.Encoding.UTF8)
            ElseIf Not Clipboard.GetData(DataFormats.FileDrop) Is Nothing Then
                For Each filePath As String In Clipboard.GetFileDropList
                    Dim myfile As New FileInfo(filePath)
                    ' Copies each dropped or copied file into PathSalvar. A failure on one file
                    ' stops the rest, and those already copied stay.
                    File.Copy(myfile.FullName, geraNameFile(PathSalvar, myfile.Name))
                Next
            End If
        Catch ex As Exception
            MsgBox("Ocorreu um erro ao colar os arquivos." + ex.Message, MsgBoxStyle.Exclamation, "Erro")
        End Try
    End Sub

    ''' <summary>
    ''' Carrega a lista de arquivos para visualização
    ''' </summary>
    Private Sub CarregarArquivos()
        ' Without a folder there is nothing to list, and the previous items stay on screen.
        If PathSalvar.Equals("") Then Exit Sub

        Try
            ' Creates a missing folder, so an empty list means an empty folder rather than a
            ' folder that was not found.
            If Not Directory.Exists(PathSalvar) Then
                Directory.CreateDirectory(PathSalvar)
            End If

            Dim Item As ListViewItem
            Dim myDir As New DirectoryInfo(PathSalvar)

            lvwFiles.Items.Clear()
            ' The list is rebuilt from scratch on each call, so the shown order is the order
            ' GetFiles returns. Subfolders are not listed.
            For Each file As FileInfo In myDir.GetFiles
                Item = New ListViewItem(file.Name)
                Item.SubItems.Add(file.LastWriteTime.ToString("dd/MM/yyyy HH:mm:ss"))

                ' Chooses the unit by the number of digits in the byte count. For example, 524288
                ' bytes has 6 digits and shows as 512.00 KB. 2097152 bytes has 7 digits and shows
                ' as 2.00 MB.
                If file.Length.ToString.Length <= 6 Then
                    Item.SubItems.Add((file.Length / 1024).ToString("#,##0.00") + " KB")
                Else
                    Item.SubItems.Add((file.Length / 1024 / 1024).ToString("#,##0.00") + " MB")
                End If

                ' Extensions not in the table get index 0.
                Item.ImageIndex = GetIndexFigura(file.Extension)

                lvwFiles.Items.Add(Item)
            Next

            ' Selecting item 0 raises SelectedIndexChanged, and that handler fills the labels and
            ' the preview. Otherwise the labels are reset and the preview is cleared.
            If QuantidadeArquivos() > 0 And ExibirPrimeiroAnexo Then
                lvwFiles.Items(0).Selected = True
            Else
                DefinirDadosArquivo("Nenhum arquivo selecionado", "-", "-", "-", "-", True)
            End If

        Catch ex As Exception
            MsgBox("Ocorreu um erro ao carregar os arquivos do diretório " + PathSalvar + ": " + ex.Message, MsgBoxStyle.Critical, "Erro")
        End Try
    End Sub

    ''' <summary>
    ''' Retorna a quantidade de anexos exibidos
    ''' </summary>
    ''' <returns>Número de itens exibidos</returns>
    Function QuantidadeArquivos() As Integer
        ' Counts the items on screen, so it matches the folder only as of the last
        ' CarregarArquivos.
        Return lvwFiles.Items.Count
    End Function


    ''' <summary>
    ''' Retorna o index da imagem da extensão do arquivo
    ''' </summary>
    ''' <param name="ext">Extensão do arquivo</param>
    ''' <returns>Index da imagem na imagelist</returns>
    Private Function GetIndexFigura(ByVal ext As String) As Integer
        ' The comparison ignores case and surrounding spaces. Any extension not listed falls
        ' through the Select, and the function returns the Integer default of 0, the same index as
        ' ".AU".
        Select Case ext.Trim.ToUpper
            Case ".AU"
                Return 0
            Case ".AVI"
                Return 1
            Case ".BMP"
                Return 2
            Case ".DEFAULT_DOC"
                Return 3
            Case ".ICO"
                Return 4
            Case ".DLL"
                Return 5
            Case ".BAT"
                Return 6
            Case ".DOS"
                Return 7
            Case ".GIF"
                Return 8
            Case ".HLP"
                Return 9
            Case ".HTML"
                Return 10
            Case ".INF"
                Return 11
            Case ".INI"
                Return 12
            Case ".IP"
                Return 13
            Case ".ISO"
                Return 14
            Case ".JPG", ".JPEG"
                Return 15
            Case ".MDB"
                Return 16
            Case ".XLS"
                Return 17
            Case ".FTP"
                Return 18
            Case ".PWD"
                Return 19
            Case ".VSO"
                Return 20
            Case ".DOC"
                Return 21
            Case ".MIDI"
                Return 22
            Case ".MOV"
                Return 23
            Case ".MOVIE"
                Return 24
            Case ".MP3"
                Return 25
            Case ".PDF"
                Return 26
            Case ".PLAYLIST"
                Return 27
            Case ".PLAYLIST1"
                Return 28
            Case ".PLAYLIST2"
                Return 29
            Case ".PNG"
                Return 30
            Case ".PSD"
                Return 31
            Case ".QUICKTIME"
                Return 32
            Case ".RA"
                Return 33
            Case ".RAR"
                Return 34
            Case ".RM"
                Return 35
            Case ".TIFF"
                Return 36
            Case ".TXT"
                Return 37
            Case ".URL"
                Return 38
            Case ".VIDEO"
                Return 39
            Case ".VISUAL STYLE"
                Return 40
            Case ".WAVE"
                Return 41
            Case ".WBA"
                Return 42
            Case ".WINAMP"
                Return 43
            Case ".WMA"
                Return 44
            Case ".WMV"
                Return 45
            Case ".WRITE DOC"
                Return 46
            Case ".ZIP"
                Return 47
        End Select
    End Function

    ''' <summary>
    ''' Copia os arquivo para outro local
    ''' </summary>
    Private Sub CopiarArquivo()
        ' Copying out is not gated by PermitirAlteracoes, because the source folder is left
        ' unchanged. Nothing happens if no item is selected or the folder dialog is cancelled.
        If lvwFiles.SelectedItems.Count > 0 AndAlso fbdControle.ShowDialog() = DialogResult.OK Then
            Try
                For Each Item As ListViewItem In lvwFiles.SelectedItems
                    Dim fil As New IO.FileInfo(PathSalvar + "\" + Item.Text)
                    ' Each destination name is built with geraNameFile from the chosen folder and
                    ' the item's name.
                    File.Copy(fil.FullName, geraNameFile(fbdControle.SelectedPath, Item.Text))
                Next
            Catch ex As Exception
                MsgBox("Não foi possível copiar um ou mais arquivos selecionados." + ex.Message, MsgBoxStyle.Critical, "Erro")
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Recorta os arquivos do local original para outro local
    ''' </summary>
    Private Sub RecortarArquivo()
        If PermitirAlteracoes = False Then Exit Sub

        If lvwFiles.SelectedItems.Count > 0 Then
            ' The preview is cleared before the files are moved, so it shows no entries whose
            ' files are leaving the folder. This happens even if the dialog is then cancelled.
            fvExibicao.ClearFilesList()
            If fbdControle.ShowDialog() = DialogResult.OK Then
                Try
                    For Each Item As ListViewItem In lvwFiles.SelectedItems
                        Dim fil As New IO.FileInfo(PathSalvar + "\" + Item.Text)
                        ' File.Move removes the file from PathSalvar. The calling handler's reload
                        ' then drops it from the list.
                        File.Move(fil.FullName, geraNameFile(fbdControle.SelectedPath, Item.Text))
                    Next
                Catch ex As Exception
                    MsgBox("Não foi possível recortar um ou mais arquivos selecionados." + ex.Message, MsgBoxStyle.Critical, "Erro")
                End Try
            End If
        End If
    End Sub

    ''' <summary>
    ''' Exclui os arquivos selecionados
    ''' </summary>
    Private Sub ExcluirArquivo()
        If PermitirAlteracoes = False Then Exit Sub

        If lvwFiles.SelectedItems.Count > 0 Then

            Dim msg As String
            ' Only the wording changes with the count; both forms delete every selected item.
            If lvwFiles.SelectedItems.Count = 1 Then
                msg = "Deseja excluir o arquivo selecionado?"
            Else
                msg = "Deseja excluir os arquivos selecionados?"
            End If

            ' The preview is cleared before the confirmation, so it stays empty even when the user
            ' answers No.
            fvExibicao.ClearFilesList()

            If MsgBox(msg, MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Confirmação") = MsgBoxResult.Yes Then
                Try
                    For Each Item As ListViewItem In lvwFiles.SelectedItems
                        ' Sends the file to the recycle bin instead of deleting it permanently.
                        ' With OnlyErrorDialogs, Windows shows only its error dialogs, and a
                        ' failure ends the loop.
                        FileIO.FileSystem.DeleteFile(PathSalvar + "\" + Item.Text, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin)
                    Next
                Catch ex As Exception
                    MsgBox("Não foi possível enviar para lixeira um ou mais arquivos selecionados." + ex.Message, MsgBoxStyle.Critical, "Erro")
                End Try
            End If

            ' Reloads here as well as in the calling handler, so the list reflects the deletion
            ' before the handler reloads it again.
            CarregarArquivos()
        End If
    End Sub

    ''' <summary>
    ''' Renomeia um arquivo pelo nome completo (nome + extensão)
    ''' </summary>
    ''' <param name="NomeAntigo">Nome original do arquivo</param>
    ''' <param name="NovoNome">Novo nome do arquivo</param>
    ''' <returns>Status da renomeação do arquivo</returns>
    Private Function RenomearArquivo(ByVal NomeAntigo As String, ByVal NovoNome As String) As Boolean
        ' In read-only mode nothing is assigned, so the function returns False, and AfterLabelEdit
        ' cancels the edit.
        If PermitirAlteracoes Then
            Try
                ' The new name goes through geraNameFile before the move, with the old file looked
                ' up by its current list text.
                File.Move(PathSalvar + "\" + NomeAntigo, geraNameFile(PathSalvar, NovoNome))
                RenomearArquivo = True
            Catch ex As Exception
                MsgBox("Ocorreu um erro ao renomear o arquivo: " + ex.Message, MsgBoxStyle.Critical, "Erro")
                RenomearArquivo = False
            End Try
        End If
    End Function

    ''' <summary>
    ''' Escaneia um arquivo
    ''' </summary>
    Private Sub EscanearArquivo()
        If PermitirAlteracoes = False Then Exit Sub

        Try
            Dim myScan As New clsEscanear
            Dim imgScan As Image = myScan.Escanear
            ' The scanned image is saved as JPEG under a path built from PathSalvar and
            ' NomeArqTemp.
            imgScan.Save(geraNameFile(PathSalvar + "\" + NomeArqTemp).Replace("\", DirectorySeparatorChar), Imaging.ImageFormat.Jpeg)
            imgScan.Dispose()
        Catch ex As Exception
            ' An exception with exactly this message ends the scan without any dialog; any other
            ' error is shown.
            If ex.Message = "Ação Cancelada" Then Exit Sub
            MsgBox("Ocorreu um erro ao escanear: " + ex.Message, MsgBoxStyle.Critical, "Erro")
        End Try
    End Sub

    ''' <summary>
    ''' Configura o acesso dos botões na tela
    ''' </summary>
    Private Sub PermiteAlteracoes()
        ' Toggles the nine items for delete, paste, scan, cut and add. The copy and open items are
        ' never touched, so they stay available in read-only mode.
        If PermitirAlteracoes = True Then
            tsmDeletar.Enabled = True
            tsmiColar.Enabled = True
            tsmiEscanear.Enabled = True
            tsmiRecortar.Enabled = True
            nbiExcluir.Enabled = True
            nbiColar.Enabled = True
            nbiEscanear.Enabled = True
            nbiAdicionar.Enabled = True
            nbiRecortar.Enabled = True
        Else
            tsmDeletar.Enabled = False
            tsmiColar.Enabled = False
            tsmiEscanear.Enabled = False
            tsmiRecortar.Enabled = False
            nbiExcluir.Enabled = False
            nbiColar.Enabled = False
            nbiEscanear.Enabled = False
            nbiAdicionar.Enabled = False
            nbiRecortar.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Ativa ou desativa a exibição do menu
    ''' </summary>
    ''' <param name="Exibir">Status da exibição do menu</param>
    Private Sub ExibicaoMenu(ByVal Exibir As Boolean)
        ' Hiding the menu leaves only Panel2 of sccMenu visible; showing it restores both panels.
        If Exibir = False Then
            sccMenu.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Panel2
        Else
            sccMenu.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Both
        End If

        ' Keeps the checkbox and the context-menu item showing the same state, whichever of them
        ' started the change.
        chkVisualizarMenu.Checked = Exibir
        tsmiExibirMenu.Checked = Exibir
    End Sub

    ''' <summary>
    ''' Ativa ou desativa a exibição de anexos
    ''' </summary>
    ''' <param name="Exibir">Status da exibição dos anexos</param>
    Private Sub ExibicaoAnexos(ByVal Exibir As Boolean)
        If chkVisualizar.Checked = False Then
            fvExibicao.ClearFilesList()
            sccArquivos.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Panel2
        Else
            sccArquivos.PanelVisibility = DevExpress.XtraEditors.SplitPanelVisibility.Both
        End If

        ' Syncs the checkbox and the menu item to the requested value, so the ExibirAnexos getter
        ' reads it back from the checkbox.
        chkVisualizar.Checked = Exibir
        tsmiVisualizarAnexos.Checked = Exibir
    End Sub

    ''' <summary>
    ''' Atualiza as informações do arquivo selecionado
    ''' </summary>
    ''' <param name="NomeArquivo">Nome do arquivo</param>
    ''' <param name="TamanhoArquivo">Tamanho do arquivo</param>
    ''' <param name="TipoArquivo">Tipo do arquivo</param>
    Private Sub DefinirDadosArquivo(ByVal NomeArquivo As String, _
                                    ByVal TamanhoArquivo As String, _
                                    ByVal TipoArquivo As String, _
                                    ByVal DataModificacao As String, _
                                    ByVal DataUltimoAcesso As String, _
                                    ByVal LimparVisualizacao As Boolean)

        ' The five labels take whatever text is passed, including the "-" placeholders used when
        ' no single file is selected.
        lblNomeArquivo.Text = NomeArquivo
        lblTamanhoArquivo.Text = TamanhoArquivo
        lblTipoArquivo.Text = TipoArquivo
        lblModificadoArquivo.Text = DataModificacao
        lblUltimoAcessoArquivo.Text = DataUltimoAcesso

        ' The preview is cleared only on request. SelectedIndexChanged passes False because it has
        ' already cleared and refilled the preview itself.
        If LimparVisualizacao Then fvExibicao.ClearFilesList()

    End Sub

#End Region

#Region " EVENTOS "

    ''' <summary>
    ''' Every action handler below follows the same pattern: run the operation, then rebuild the
    ''' list so it matches the folder, whether or not the operation changed anything.
    ''' </summary>
    Private Sub tsmiRecortar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiRecortar.Click
        RecortarArquivo()
        CarregarArquivos()
    End Sub

    Private Sub tsmiColar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiColar.Click
        ColarArquivo()
        CarregarArquivos()
    End Sub

    Private Sub tsmiCopiar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiCopiar.Click
        CopiarArquivo()
        CarregarArquivos()
    End Sub

    Private Sub tsmDeletar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmDeletar.Click
        ExcluirArquivo()
        CarregarArquivos()
    End Sub

    Private Sub tsmiEscanear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsmiEscanear.Click
        EscanearArquivo()
        CarregarArquivos()
    End Sub

    Private Sub tsmiVisualizarAnexos_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiVisualizarAnexos.Click
        ' Copies the menu item's checked state into the property, which then updates the checkbox
        ' and the panel.
        ExibirAnexos = tsmiVisualizarAnexos.Checked
    End Sub

    Private Sub tsmiExibirMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tsmiExibirMenu.Click
        ExibirMenu = tsmiExibirMenu.Checked
    End Sub

    Private Sub nbiEscanear_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiEscanear.LinkClicked
        EscanearArquivo()
        CarregarArquivos()
    End Sub

    Private Sub nbiExcluir_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiExcluir.LinkClicked
        ExcluirArquivo()
        CarregarArquivos()
    End Sub

    Private Sub nbiColar_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiColar.LinkClicked
        ColarArquivo()
        CarregarArquivos()
    End Sub

    Private Sub nbiRecortar_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiRecortar.LinkClicked
        RecortarArquivo()
        CarregarArquivos()
    End Sub

    Private Sub nbiAbrir_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiAbrir.LinkClicked
        ' Opening changes no files, but the reload still rebuilds the list and reapplies the
        ' first-item selection rule.
        AbrirArquivo()
        CarregarArquivos()
    End Sub

    Private Sub nbiAdicionar_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiAdicionar.LinkClicked
        AdicionarArquivo()
        CarregarArquivos()
    End Sub

    Private Sub nbiCopiar_LinkClicked(ByVal sender As System.Object, ByVal e As DevExpress.XtraNavBar.NavBarLinkEventArgs) Handles nbiCopiar.LinkClicked
        CopiarArquivo()
        CarregarArquivos()
    End Sub

    Private Sub lvwFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwFiles.SelectedIndexChanged
        Dim ArquivoExibicao As IO.FileInfo

        Try
            Dim TamanhoArquivo As String
            ' The preview is emptied and refilled on every selection change, so it always shows
            ' exactly the selected files.
            If lvwFiles.SelectedItems.Count > 0 Then
                fvExibicao.ClearFilesList()
                Dim tamanho As Double
                For Each Item As ListViewItem In lvwFiles.SelectedItems
                    ArquivoExibicao = New IO.FileInfo(PathSalvar + "\" + Item.Text)
                    ' With several files selected, only their sizes are added up; the labels are
                    ' filled once after the loop.
                    If lvwFiles.SelectedItems.Count > 1 Then
                        tamanho += ArquivoExibicao.Length
                    Else
                        ' Same digit rule as in CarregarArquivos: up to 6 digits is shown in KB,
                        ' more in MB. The dates shown here omit the seconds.
                        If ArquivoExibicao.Length.ToString.Length <= 6 Then
                            TamanhoArquivo = (ArquivoExibicao.Length / 1024).ToString("#,##0.00") + " KB"
                        Else
                            TamanhoArquivo = (ArquivoExibicao.Length / 1024 / 1024).ToString("#,##0.00") + " MB"
                        End If

                        DefinirDadosArquivo(ArquivoExibicao.Name, TamanhoArquivo, ArquivoExibicao.Extension.ToUpper.Replace(".", ""), ArquivoExibicao.LastWriteTime.ToString("dd/MM/yyyy HH:mm"), ArquivoExibicao.LastAccessTime.ToString("dd/MM/yyyy HH:mm"), False)
                    End If

                    ' Files are added to the preview only while the preview checkbox is checked.
                    If chkVisualizar.Checked Then fvExibicao.AddFileList(ArquivoExibicao, True)
                Next

                If lvwFiles.SelectedItems.Count > 1 Then
                    ' The total is a Double, so its ToString length decides the unit. For example,
                    ' 1500000 bytes has 7 characters and shows as 1.43 MB.
                    If tamanho.ToString.Length <= 6 Then
                        TamanhoArquivo = (tamanho / 1024).ToString("#,##0.00") + " KB"
                    Else
                        TamanhoArquivo = (tamanho / 1024 / 1024).ToString("#,##0.00") + " MB"
                    End If
                    DefinirDadosArquivo("Vários arquivos", TamanhoArquivo, "-", "-", "-", False)
                End If

            Else
                ' Runs when a selection is cleared. The labels are reset, and the preview was not
                ' cleared above because that only happens when items are selected.
                DefinirDadosArquivo("Nenhum arquivo selecionado", "-", "-", "-", "-", False)
            End If

        Catch myException As IO.IOException
            MsgBox("Ocorreu um erro ao exibir os arquivos selecionados: " + myException.Message + vbNewLine + vbNewLine + "Verifique se o arquivo não está sendo executado por outro processo.", MsgBoxStyle.Critical, "Erro")
        Catch ex As Exception
            MsgBox("Ocorreu um erro ao exibir os arquivos selecionados: " + ex.Message, MsgBoxStyle.Critical, "Erro")
        End Try
    End Sub

    Private Sub lvwFiles_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwFiles.DragOver
        ' Accepts a drop that carries a bitmap, non-blank text or a file list, and shows the copy
        ' cursor. Anything else is refused.
        If e.Data.GetData(DataFormats.Bitmap) IsNot Nothing OrElse (e.Data.GetData(DataFormats.Text) IsNot Nothing AndAlso Not (e.Data.GetData(DataFormats.Text).ToString.Trim.Equals(String.Empty))) OrElse e.Data.GetData(DataFormats.FileDrop) IsNot Nothing Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub lvwFiles_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvwFiles.DragDrop
        If e.Data.GetData(DataFormats.Bitmap) IsNot Nothing OrElse (e.Data.GetData(DataFormats.Text) IsNot Nothing AndAlso Not (e.Data.GetData(DataFormats.Text).ToString.Trim.Equals(String.Empty))) OrElse e.Data.GetData(DataFormats.FileDrop) IsNot Nothing Then
            ' Clears the clipboard and replaces it with the dropped data, so ColarArquivo can
            ' handle drops and pastes the same way. Whatever the user had on the clipboard before
            ' is lost.
            Clipboard.Clear()

            ' Uses the same bitmap, text, file-list priority as ColarArquivo, so only one kind of
            ' dropped data is stored.
            If e.Data.GetData(DataFormats.Bitmap) IsNot Nothing Then
                Clipboard.SetData(DataFormats.Bitmap, e.Data.GetData(DataFormats.Bitmap))
            ElseIf e.Data.GetData(DataFormats.Text) IsNot Nothing AndAlso Not (e.Data.GetData(DataFormats.Text).ToString.Trim.Equals(String.Empty)) Then
                Clipboard.SetData(DataFormats.Text, e.Data.GetData(DataFormats.Text))
            ElseIf e.Data.GetData(DataFormats.FileDrop) IsNot Nothing Then
                Clipboard.SetData(DataFormats.FileDrop, e.Data.GetData(DataFormats.FileDrop))
            End If

            ' The paste runs under the same PermitirAlteracoes check as a normal paste, so in
            ' read-only mode a drop only replaces the clipboard.
            ColarArquivo()
            CarregarArquivos()
        End If
    End Sub

    Private Sub cboModoExibicao_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboModoExibicao.SelectedIndexChanged
        If cboModoExibicao.SelectedItem Is Nothing Then Exit Sub

        Dim Modo As String
        ' Matches the lower-cased Portuguese captions of the combo items; any other caption falls
        ' back to List view.
        Modo = cboModoExibicao.SelectedItem.ToString.ToLower
        If Modo = "lista" Then
            lvwFiles.View = View.List
        ElseIf Modo = "detalhes" Then
            lvwFiles.View = View.Details
        ElseIf Modo = "ícones grandes" Then
            lvwFiles.View = View.LargeIcon
        ElseIf Modo = "ícones pequenos" Then
            lvwFiles.View = View.SmallIcon
        Else
            lvwFiles.View = View.List
        End If
    End Sub

    Private Sub lvwFiles_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvwFiles.AfterLabelEdit
        ' The label is Nothing when the edit ends without a change, and then no rename is tried.
        If e.Label IsNot Nothing Then
            fvExibicao.ClearFilesList()
            ' A failed rename cancels the edit, so the item shows its old name again before the
            ' list is rebuilt.
            If Not RenomearArquivo(lvwFiles.Items.Item(e.Item).Text, e.Label) Then e.CancelEdit = True
            CarregarArquivos()
        End If
    End Sub

    Private Sub lvwFiles_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lvwFiles.DoubleClick
        ' Opens all selected items, with the same confirmation as the open button when there are
        ' several.
        If lvwFiles.SelectedItems.Count > 0 Then AbrirArquivo()
    End Sub

    Private Sub chkVisualizar_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisualizar.CheckedChanged
        ' Routes the checkbox through the property, so the panel and the menu item follow it.
        ExibirAnexos = chkVisualizar.Checked
    End Sub

    Private Sub chkVisualizarMenu_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVisualizarMenu.CheckedChanged
        ' Same routing as the preview checkbox, for the menu panel.
        ExibirMenu = chkVisualizarMenu.Checked
    End Sub

    Private Sub lvwFiles_BeforeLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.LabelEditEventArgs) Handles lvwFiles.BeforeLabelEdit
        ' Blocks in-place renaming in read-only mode before the edit box opens, instead of
        ' rejecting the name afterwards.
        If PermitirAlteracoes = False Then e.CancelEdit = True
    End Sub

#End Region

End Class
