''' <summary>
''' A file preview control that records the files handed to it and shows the first one in whichever
''' viewer suits its extension. AddFileList adds each file to a list and, when asked to show,
''' classifies it with GetTypeFile. It then loads it into a picture box, browser, rich text box,
''' word-processing control or spreadsheet control, or writes a message to an information label.
''' SetTipoExibicao hides and undocks every viewer before filling the area with at most one of them.
''' ClearFilesList resets the display and empties the list. A context menu on the image changes its
''' size mode and copies the image file elsewhere.
''' </summary>
Public Class FileView

    ''' <summary>
    ''' Category of a file, derived only from its extension by GetTypeFile; HTM, HTML and XML are
    ''' separate values but all end up in the browser.
    ''' </summary>
    Public Enum TipoArquivo
        Imagem
        Audio
        RTF
        TXT
        Video
        HTM
        HTML
        XML
        WDM
        Outro
        PDF
        XLS
    End Enum

    ''' <summary>
    ''' Which viewer SetTipoExibicao brings forward; Mensagem, Audio and Video dock no viewer, and
    ''' only Informativo shows the label.
    ''' </summary>
    Private Enum TipoExibicao
        Image
        Texto
        RTF
        HTML
        Mensagem
        Informativo
        Planilha
        Audio
        Video
    End Enum


#Region "Variáveis de instância"

    ''' <summary>
    ''' Files in the order they were added; only the first one is ever displayed, and the count
    ''' decides between a preview and a "several files" message.
    ''' </summary>
    Private _filesSelecteds As New List(Of IO.FileInfo)
    Private _modoViewImage As PictureBoxSizeMode = PictureBoxSizeMode.Zoom

    ''' <summary>
    ''' Defaults to True; gates both the enabled state of the save-as menu item and the save handler
    ''' itself.
    ''' </summary>
    Private _enabledSave As Boolean = True
    Private _enabledOpen As Boolean = False
    Private _showFileEmpty As Boolean = True

#End Region
   
#Region "Propriedades"
    Private ReadOnly Property FilesSelecteds() As List(Of IO.FileInfo)
        Get
            Return _filesSelecteds
        End Get

    End Property

    Public Property ModoViewImage() As PictureBoxSizeMode
        Get
            Return _modoViewImage
        End Get
        Set(ByVal value As PictureBoxSizeMode)
            ' The event is raised before the field changes, so a handler reading ModoViewImage
            ' still sees the old mode; the picture box is updated even when the value is
            ' unchanged.
            If (_modoViewImage <> value) Then
                RaiseEvent ModViewImageChanged()
            End If
            _modoViewImage = value
            pcbView.SizeMode = _modoViewImage
        End Set
    End Property

    Public Property EnabledSave() As Boolean
        Get
            Return Me._enabledSave
        End Get
        Set(ByVal value As Boolean)
            Me._enabledSave = value
        End Set
    End Property

    Public Property EnabledOpen() As Boolean
        Get
            Return Me._enabledOpen
        End Get
        Set(ByVal value As Boolean)
            Me._enabledOpen = value
        End Set
    End Property
#End Region

    Private Function GetTypeFile(ByVal pFile As IO.FileInfo) As TipoArquivo
        ' The extension is upper-cased so ".Jpg" and ".JPG" match alike; a name with no extension
        ' gives "" and falls to Outro. .MP4 is counted as audio and .DOC/.DOCX as RTF, so
        ' "report.docx" is routed to the word-processing viewer.
        Select Case pFile.Extension.ToUpper()
            Case ".GIF", ".PNG", ".BMP", ".JPG", ".JPEG", ".WMF"
                Return TipoArquivo.Imagem
            Case ".MPG", ".MPEG", ".AVI", ".MOV", ".WMV"
                Return TipoArquivo.Video
            Case ".MP3", ".WAV", ".MP4", ".MID", ".WAVE"
                Return TipoArquivo.Audio
            Case ".RTF", ".DOC", ".DOCX"
                Return TipoArquivo.RTF
            Case ".HTM"
                Return TipoArquivo.HTM
            Case ".HTML"
                Return TipoArquivo.HTML
            Case ".TXT"
                Return TipoArquivo.TXT
            Case ".XML"
                Return TipoArquivo.XML
            Case ".WDM"
                Return TipoArquivo.WDM
            Case ".PDF"
                Return TipoArquivo.PDF
            Case ".XLS"
                Return TipoArquivo.XLS
            Case Else
                Return TipoArquivo.Outro
        End Select
    End Function

    ''' <summary>
    ''' Every viewer is first hidden and undocked so that the previous one cannot stay on screen;
    ''' only the chosen one is then docked with Fill. For Mensagem nothing at all stays visible.
    ''' </summary>
    Private Sub SetTipoExibicao(ByVal tipExib As TipoExibicao)
        rtbView.Visible = False
        wbbView.Visible = False
        pcbView.Visible = False
        tcVisualizadorWord.Visible = False
        fpsVisualizadorExcel.Visible = False

        rtbView.Dock = DockStyle.None
        wbbView.Dock = DockStyle.None
        pcbView.Dock = DockStyle.None
        tcVisualizadorWord.Dock = DockStyle.None
        fpsVisualizadorExcel.Dock = DockStyle.None

        lblInfo.Visible = (tipExib = TipoExibicao.Informativo)

        If (tipExib = TipoExibicao.Image) Then
            pcbView.Visible = True
            pcbView.Dock = DockStyle.Fill
        ElseIf (tipExib = TipoExibicao.HTML) Then
            wbbView.Visible = True
            wbbView.Dock = DockStyle.Fill
        ElseIf (tipExib = TipoExibicao.Texto) Then
            rtbView.Visible = True
            rtbView.Dock = DockStyle.Fill
        ElseIf (tipExib = TipoExibicao.RTF) Then
            tcVisualizadorWord.Visible = True
            tcVisualizadorWord.Dock = DockStyle.Fill
        ElseIf (tipExib = TipoExibicao.Planilha) Then
            fpsVisualizadorExcel.Visible = True
            fpsVisualizadorExcel.Dock = DockStyle.Fill
        End If
    End Sub

    Public Sub SaveFile()
    End Sub

    Public Sub OpenFile()
    End Sub

    ''' <summary>
    ''' Wraps the path in a FileInfo; the FileInfo constructor throws for an empty or malformed
    ''' path, before anything is added.
    ''' </summary>
    Public Sub AddFileList(ByVal pPathFile As String, ByVal pShowFile As Boolean)
        Me.AddFileList(New IO.FileInfo(pPathFile), pShowFile)
    End Sub

    Public Sub AddFileList(ByVal pFile As IO.FileInfo, ByVal pShowFile As Boolean)
        Me.FilesSelecteds.Add(pFile)

        ' With pShowFile False the file is only recorded and the display is left as it was, but
        ' AddedFile is still raised.
        If (pShowFile) Then
            If (Me.FilesSelecteds.Count <= 0) Then
                lblInfo.Text = "Nenhum arquivo selecionado."
                lblInfo.Visible = True
            ElseIf (Me.FilesSelecteds.Count = 1) Then
                Dim tipoFile As TipoArquivo = GetTypeFile(FilesSelecteds(0))
                If (tipoFile = TipoArquivo.RTF) Then
                    SetTipoExibicao(TipoExibicao.RTF)
                    Dim loadSettings As New TXTextControl.LoadSettings
                    ' The stream type follows the lower-cased file ending: .doc as MSWord, .rtf as
                    ' RichTextFormat, .docx as WordprocessingML. "x.docx" does not end with
                    ' ".doc", so the .doc test does not catch it.
                    If (FilesSelecteds(0).FullName = "") Then
                        tcVisualizadorWord.Load(TXTextControl.StreamType.MSWord, loadSettings)
                    ElseIf (FilesSelecteds(0).FullName.ToLower.EndsWith(".doc")) Then
                        tcVisualizadorWord.Load(FilesSelecteds(0).FullName, TXTextControl.StreamType.MSWord, loadSettings)
                    ElseIf (FilesSelecteds(0).FullName.ToLower.EndsWith(".rtf")) Then
                        tcVisualizadorWord.Load(FilesSelecteds(0).FullName, TXTextControl.StreamType.RichTextFormat, loadSettings)
                    ElseIf (FilesSelecteds(0).FullName.ToLower.EndsWith(".docx")) Then
                        tcVisualizadorWord.Load(FilesSelecteds(0).FullName, TXTextControl.StreamType.WordprocessingML, loadSettings)
                    End If
                ElseIf (tipoFile = TipoArquivo.XLS) Then
                    ' The workbook is loaded and every sheet is protected before the grid is
                    ' shown, so the preview cannot be edited.
                    fpsVisualizadorExcel.OpenExcel(FilesSelecteds(0).FullName)
                    For Each sheet As FarPoint.Win.Spread.SheetView In fpsVisualizadorExcel.Sheets
                        sheet.Protect = True
                    Next
                    SetTipoExibicao(TipoExibicao.Planilha)
                ElseIf (tipoFile = TipoArquivo.TXT) Then
                    rtbView.LoadFile(FilesSelecteds(0).FullName, RichTextBoxStreamType.PlainText)
                    SetTipoExibicao(TipoExibicao.Texto)
                ElseIf tipoFile = TipoArquivo.HTM OrElse tipoFile = TipoArquivo.HTML OrElse _
                        tipoFile = TipoArquivo.XML Then
                    ' HTM, HTML and XML are opened by the browser through a file URI made by
                    ' prefixing the full path.
                    wbbView.Navigate("file:///" + FilesSelecteds(0).FullName)
                    SetTipoExibicao(TipoExibicao.HTML)
                ElseIf tipoFile = TipoArquivo.PDF Then
                    Try
                        Dim Reg As Microsoft.Win32.RegistryKey
                        Reg = Microsoft.Win32.Registry.LocalMachine
                        ' The PDF goes to the browser only when this key opens read-only under the
                        ' local machine hive; the key is closed at once, since only its presence
                        ' matters.
                        Reg = Reg.OpenSubKey("Software\Adobe\Acrobat Reader", False)
                        If Not Reg Is Nothing Then
                            Reg.Close()
                            wbbView.Navigate("file:///" + FilesSelecteds(0).FullName)
                            SetTipoExibicao(TipoExibicao.HTML)
                        Else
                            lblInfo.Text = "Não é possível exibir o arquivo, pois o Adobe Reader não foi encontrado."
                        End If
                    Catch ex As Exception
                        ' Any exception while reading the registry still falls back to showing the
                        ' PDF in the browser.
                        wbbView.Navigate("file:///" + FilesSelecteds(0).FullName)
                        SetTipoExibicao(TipoExibicao.HTML)
                    End Try
                ElseIf tipoFile = TipoArquivo.Imagem Then
                    ' The image is loaded from its path; the save-as handler later copies from
                    ' this same ImageLocation.
                    pcbView.ImageLocation = FilesSelecteds(0).FullName
                    SetTipoExibicao(TipoExibicao.Image)
                ElseIf (tipoFile = TipoArquivo.WDM) Then
                    SetTipoExibicao(TipoExibicao.Mensagem)
                Else
                    ' Audio, video and unrecognised files are not played or rendered, only
                    ' described on the label.
                    If (tipoFile = TipoArquivo.Audio) Then
                        lblInfo.Text = "Não é possível exibir arquivo de audio."
                    ElseIf (tipoFile = TipoArquivo.Video) Then
                        lblInfo.Text = "Não é possível exibir arquivo de vídeo."
                    ElseIf (tipoFile = TipoArquivo.Outro) Then
                        lblInfo.Text = "Não é possível exibir o arquivo."
                    End If
                    SetTipoExibicao(TipoExibicao.Informativo)
                End If
            Else
                lblInfo.Text = "Vários arquivos selecionados."
                SetTipoExibicao(TipoExibicao.Informativo)
            End If
        End If

        ' Raised once per call, after any display work, whether or not the file was shown.
        RaiseEvent AddedFile(pFile)
    End Sub

    ''' <summary>
    ''' The first file's type is read before the list is cleared, so the browser can be blanked for
    ''' a PDF and the spreadsheet reset for an XLS. Clearing first would skip both.
    ''' </summary>
    Public Sub ClearFilesList()
        SetTipoExibicao(TipoExibicao.Informativo)
        lblInfo.Text = "Nenhum arquivo selecionado."
        lblInfo.Visible = True
        If (Me.FilesSelecteds.Count > 0) AndAlso GetTypeFile(FilesSelecteds(0)) = TipoArquivo.PDF Then
            wbbView.Navigate("about:blank")
        ElseIf (Me.FilesSelecteds.Count > 0) AndAlso (GetTypeFile(FilesSelecteds(0)) = TipoArquivo.Audio Or GetTypeFile(FilesSelecteds(0)) = TipoArquivo.Video) Then

        ElseIf (Me.FilesSelecteds.Count > 0) AndAlso GetTypeFile(FilesSelecteds(0)) = TipoArquivo.XLS Then
            Me.fpsVisualizadorExcel.Reset()
        End If
        Me.FilesSelecteds.Clear()
    End Sub

    'Evento responsável para ajudar a capturar o objeto depois de selecionado
    Public Event AddedFile(ByVal pFileAdd As IO.FileInfo)
    ' Evento capturar quando o modo do image é alterado
    Public Event ModViewImageChanged()

#Region "Controle gerenciador"
    ''' <summary>
    ''' These four handlers go through the property, so the picture box is updated and
    ''' ModViewImageChanged is raised.
    ''' </summary>
    Private Sub mniImageCenter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniImageCenter.Click
        ModoViewImage = PictureBoxSizeMode.CenterImage
    End Sub

    Private Sub mniImageEstendido_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniImageEstendido.Click
        Me.ModoViewImage = PictureBoxSizeMode.StretchImage
    End Sub

    Private Sub mniImageNormal_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniImageNormal.Click
        Me.ModoViewImage = PictureBoxSizeMode.Normal
    End Sub

    Private Sub mniImageAmpliado_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniImageAmpliado.Click
        Me.ModoViewImage = PictureBoxSizeMode.Zoom
    End Sub

    Private Sub mniImageSalvarComo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mniImageSalvarComo.Click
        ' EnabledSave is checked here as well as in the menu state, so the save-as action honours
        ' it however it is invoked.
        If (EnabledSave) Then
            Dim sfdSaveAs As New SaveFileDialog
            sfdSaveAs.Title = "Salvar imagem como"
            ' The default extension is taken from the file being shown, e.g. ".png" for a PNG.
            sfdSaveAs.DefaultExt = IO.Path.GetExtension(pcbView.ImageLocation)
            If (sfdSaveAs.ShowDialog() = System.Windows.Forms.DialogResult.OK) Then
                Dim arqFileImage As New IO.FileInfo(pcbView.ImageLocation)
                ' This copies the original file rather than the displayed bitmap, so the size mode
                ' does not affect the saved file. An existing target is overwritten, as the dialog
                ' has asked.
                arqFileImage.CopyTo(sfdSaveAs.FileName, True)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Just before the menu opens, the check marks are synced with the current size mode and the
    ''' save item follows EnabledSave.
    ''' </summary>
    Private Sub cmsImageView_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmsImageView.Opening
        mniImageCenter.Checked = (_modoViewImage = PictureBoxSizeMode.CenterImage)
        mniImageEstendido.Checked = (_modoViewImage = PictureBoxSizeMode.StretchImage)
        mniImageNormal.Checked = (_modoViewImage = PictureBoxSizeMode.Normal)
        mniImageAmpliado.Checked = (_modoViewImage = PictureBoxSizeMode.Zoom)
        mniImageSalvarComo.Enabled = EnabledSave
    End Sub

    Private Sub lblInfo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInfo.Click

    End Sub
#End Region

    
End Class
