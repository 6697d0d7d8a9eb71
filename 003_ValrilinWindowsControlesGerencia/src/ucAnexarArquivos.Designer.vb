Imports DevExpress.XtraNavBar

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ucAnexarArquivos
    Inherits DevExpress.XtraEditors.XtraUserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
            MyBase.Dispose(disposing)
        Catch ex As Exception
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ucAnexarArquivos))
        Me.fbdControle = New System.Windows.Forms.FolderBrowserDialog
        Me.ofdControle = New System.Windows.Forms.OpenFileDialog
        Me.sccMenu = New DevExpress.XtraEditors.SplitContainerControl
        Me.NavBarControl1 = New DevExpress.XtraNavBar.NavBarControl
        Me.nbgAcoes = New DevExpress.XtraNavBar.NavBarGroup
        Me.nbiEscanear = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiExcluir = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiCopiar = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiColar = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiRecortar = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiAbrir = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiAdicionar = New DevExpress.XtraNavBar.NavBarItem
        Me.NavBarGroupControlContainer1 = New DevExpress.XtraNavBar.NavBarGroupControlContainer
        Me.lblUltimoAcessoArquivo = New DevExpress.XtraEditors.LabelControl
        Me.lblModificadoArquivo = New DevExpress.XtraEditors.LabelControl
        Me.lblTamanhoArquivo = New DevExpress.XtraEditors.LabelControl
        Me.lblTipoArquivo = New DevExpress.XtraEditors.LabelControl
        Me.lblTipo = New DevExpress.XtraEditors.LabelControl
        Me.lblUltimoAcesso = New DevExpress.XtraEditors.LabelControl
        Me.lblModificado = New DevExpress.XtraEditors.LabelControl
        Me.lblTamanho = New DevExpress.XtraEditors.LabelControl
        Me.lblNomeArquivo = New DevExpress.XtraEditors.LabelControl
        Me.lblArquivo = New DevExpress.XtraEditors.LabelControl
        Me.NavBarGroupControlContainer2 = New DevExpress.XtraNavBar.NavBarGroupControlContainer
        Me.chkVisualizarMenu = New DevExpress.XtraEditors.CheckEdit
        Me.chkVisualizar = New DevExpress.XtraEditors.CheckEdit
        Me.cboModoExibicao = New DevExpress.XtraEditors.ComboBoxEdit
        Me.lblExibir = New DevExpress.XtraEditors.LabelControl
        Me.nbgDetalhes = New DevExpress.XtraNavBar.NavBarGroup
        Me.nbgLayout = New DevExpress.XtraNavBar.NavBarGroup
        Me.nbiExportar = New DevExpress.XtraNavBar.NavBarItem
        Me.nbiRenomear = New DevExpress.XtraNavBar.NavBarItem
        Me.sccArquivos = New DevExpress.XtraEditors.SplitContainerControl
        Me.fvExibicao = New Valrilin.Windows.Controles.GerenciarAnexos.FileView
        Me.lvwFiles = New System.Windows.Forms.ListView
        Me.colArquivo = New System.Windows.Forms.ColumnHeader
        Me.clhModificado = New System.Windows.Forms.ColumnHeader
        Me.clhTamanho = New System.Windows.Forms.ColumnHeader
        Me.img32x32 = New System.Windows.Forms.ImageList(Me.components)
        Me.img16x16 = New System.Windows.Forms.ImageList(Me.components)
        Me.cmsEventosTela = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmiRecortar = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiColar = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiCopiar = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmDeletar = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiEscanear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.tsmiVisualizarAnexos = New System.Windows.Forms.ToolStripMenuItem
        Me.tsmiExibirMenu = New System.Windows.Forms.ToolStripMenuItem
        CType(Me.sccMenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sccMenu.SuspendLayout()
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.NavBarControl1.SuspendLayout()
        Me.NavBarGroupControlContainer1.SuspendLayout()
        Me.NavBarGroupControlContainer2.SuspendLayout()
        CType(Me.chkVisualizarMenu.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chkVisualizar.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cboModoExibicao.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sccArquivos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.sccArquivos.SuspendLayout()
        Me.cmsEventosTela.SuspendLayout()
        Me.SuspendLayout()
        '
        'ofdControle
        '
        Me.ofdControle.FileName = "OpenFileDialog1"
        '
        'sccMenu
        '
        Me.sccMenu.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sccMenu.Location = New System.Drawing.Point(0, 0)
        Me.sccMenu.Name = "sccMenu"
        '
        'sccMenu.Panel1
        '
        Me.sccMenu.Panel1.Controls.Add(Me.NavBarControl1)
        Me.sccMenu.Panel1.Text = "Panel1"
        '
        'sccMenu.Panel2
        '
        Me.sccMenu.Panel2.Controls.Add(Me.sccArquivos)
        Me.sccMenu.Panel2.Text = "Panel2"
        Me.sccMenu.Size = New System.Drawing.Size(819, 472)
        Me.sccMenu.SplitterPosition = 176
        Me.sccMenu.TabIndex = 4
        Me.sccMenu.Text = "SplitContainerControl1"
        '
        'NavBarControl1
        '
        Me.NavBarControl1.ActiveGroup = Me.nbgAcoes
        Me.NavBarControl1.ContentButtonHint = Nothing
        Me.NavBarControl1.Controls.Add(Me.NavBarGroupControlContainer1)
        Me.NavBarControl1.Controls.Add(Me.NavBarGroupControlContainer2)
        Me.NavBarControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.NavBarControl1.Groups.AddRange(New DevExpress.XtraNavBar.NavBarGroup() {Me.nbgAcoes, Me.nbgDetalhes, Me.nbgLayout})
        Me.NavBarControl1.Items.AddRange(New DevExpress.XtraNavBar.NavBarItem() {Me.nbiAdicionar, Me.nbiAbrir, Me.nbiExportar, Me.nbiRecortar, Me.nbiColar, Me.nbiRenomear, Me.nbiExcluir, Me.nbiEscanear, Me.nbiCopiar})
        Me.NavBarControl1.Location = New System.Drawing.Point(0, 0)
        Me.NavBarControl1.Name = "NavBarControl1"
        Me.NavBarControl1.OptionsNavPane.ExpandedWidth = 188
        Me.NavBarControl1.Size = New System.Drawing.Size(176, 472)
        Me.NavBarControl1.TabIndex = 1
        Me.NavBarControl1.Text = "NavBarControl1"
        Me.NavBarControl1.View = New DevExpress.XtraNavBar.ViewInfo.SkinExplorerBarViewInfoRegistrator
        '
        'nbgAcoes
        '
        Me.nbgAcoes.Caption = "Ações"
        Me.nbgAcoes.Expanded = True
        Me.nbgAcoes.ItemLinks.AddRange(New DevExpress.XtraNavBar.NavBarItemLink() {New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiEscanear), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiExcluir), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiCopiar), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiColar), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiRecortar), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiAbrir), New DevExpress.XtraNavBar.NavBarItemLink(Me.nbiAdicionar)})
        Me.nbgAcoes.Name = "nbgAcoes"
        '
        'nbiEscanear
        '
        Me.nbiEscanear.Caption = "Escanear"
        Me.nbiEscanear.LargeImage = CType(resources.GetObject("nbiEscanear.LargeImage"), System.Drawing.Image)
        Me.nbiEscanear.Name = "nbiEscanear"
        Me.nbiEscanear.SmallImage = CType(resources.GetObject("nbiEscanear.SmallImage"), System.Drawing.Image)
        '
        'nbiExcluir
        '
        Me.nbiExcluir.Caption = "Excluir"
        Me.nbiExcluir.LargeImage = CType(resources.GetObject("nbiExcluir.LargeImage"), System.Drawing.Image)
        Me.nbiExcluir.Name = "nbiExcluir"
        Me.nbiExcluir.SmallImage = CType(resources.GetObject("nbiExcluir.SmallImage"), System.Drawing.Image)
        '
        'nbiCopiar
        '
        Me.nbiCopiar.Caption = "Copiar"
        Me.nbiCopiar.LargeImage = CType(resources.GetObject("nbiCopiar.LargeImage"), System.Drawing.Image)
        Me.nbiCopiar.Name = "nbiCopiar"
        Me.nbiCopiar.SmallImage = CType(resources.GetObject("nbiCopiar.SmallImage"), System.Drawing.Image)
        '
        'nbiColar
        '
        Me.nbiColar.Caption = "Colar"
        Me.nbiColar.LargeImage = CType(resources.GetObject("nbiColar.LargeImage"), System.Drawing.Image)
        Me.nbiColar.Name = "nbiColar"
        Me.nbiColar.SmallImage = CType(resources.GetObject("nbiColar.SmallImage"), System.Drawing.Image)
        '
        'nbiRecortar
        '
        Me.nbiRecortar.Caption = "Recortar"
        Me.nbiRecortar.LargeImage = CType(resources.GetObject("nbiRecortar.LargeImage"), System.Drawing.Image)
        Me.nbiRecortar.Name = "nbiRecortar"
        Me.nbiRecortar.SmallImage = CType(resources.GetObject("nbiRecortar.SmallImage"), System.Drawing.Image)
        '
        'nbiAbrir
        '
        Me.nbiAbrir.Caption = "Abrir"
        Me.nbiAbrir.LargeImage = CType(resources.GetObject("nbiAbrir.LargeImage"), System.Drawing.Image)
        Me.nbiAbrir.Name = "nbiAbrir"
        Me.nbiAbrir.SmallImage = CType(resources.GetObject("nbiAbrir.SmallImage"), System.Drawing.Image)
        '
        'nbiAdicionar
        '
        Me.nbiAdicionar.Caption = "Adicionar"
        Me.nbiAdicionar.LargeImage = CType(resources.GetObject("nbiAdicionar.LargeImage"), System.Drawing.Image)
        Me.nbiAdicionar.Name = "nbiAdicionar"
        Me.nbiAdicionar.SmallImage = CType(resources.GetObject("nbiAdicionar.SmallImage"), System.Drawing.Image)
        '
        'NavBarGroupControlContainer1
        '
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblUltimoAcessoArquivo)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblModificadoArquivo)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblTamanhoArquivo)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblTipoArquivo)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblTipo)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblUltimoAcesso)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblModificado)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblTamanho)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblNomeArquivo)
        Me.NavBarGroupControlContainer1.Controls.Add(Me.lblArquivo)
        Me.NavBarGroupControlContainer1.Name = "NavBarGroupControlContainer1"
        Me.NavBarGroupControlContainer1.Size = New System.Drawing.Size(172, 125)
        Me.NavBarGroupControlContainer1.TabIndex = 0
        '
        'lblUltimoAcessoArquivo
        '
        Me.lblUltimoAcessoArquivo.Location = New System.Drawing.Point(65, 104)
        Me.lblUltimoAcessoArquivo.Name = "lblUltimoAcessoArquivo"
        Me.lblUltimoAcessoArquivo.Size = New System.Drawing.Size(4, 13)
        Me.lblUltimoAcessoArquivo.TabIndex = 9
        Me.lblUltimoAcessoArquivo.Text = "-"
        '
        'lblModificadoArquivo
        '
        Me.lblModificadoArquivo.Location = New System.Drawing.Point(73, 85)
        Me.lblModificadoArquivo.Name = "lblModificadoArquivo"
        Me.lblModificadoArquivo.Size = New System.Drawing.Size(4, 13)
        Me.lblModificadoArquivo.TabIndex = 8
        Me.lblModificadoArquivo.Text = "-"
        '
        'lblTamanhoArquivo
        '
        Me.lblTamanhoArquivo.Location = New System.Drawing.Point(65, 66)
        Me.lblTamanhoArquivo.Name = "lblTamanhoArquivo"
        Me.lblTamanhoArquivo.Size = New System.Drawing.Size(4, 13)
        Me.lblTamanhoArquivo.TabIndex = 7
        Me.lblTamanhoArquivo.Text = "-"
        '
        'lblTipoArquivo
        '
        Me.lblTipoArquivo.Location = New System.Drawing.Point(36, 47)
        Me.lblTipoArquivo.Name = "lblTipoArquivo"
        Me.lblTipoArquivo.Size = New System.Drawing.Size(4, 13)
        Me.lblTipoArquivo.TabIndex = 6
        Me.lblTipoArquivo.Text = "-"
        '
        'lblTipo
        '
        Me.lblTipo.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblTipo.Appearance.Options.UseFont = True
        Me.lblTipo.Location = New System.Drawing.Point(3, 47)
        Me.lblTipo.Name = "lblTipo"
        Me.lblTipo.Size = New System.Drawing.Size(27, 13)
        Me.lblTipo.TabIndex = 5
        Me.lblTipo.Text = "Tipo:"
        '
        'lblUltimoAcesso
        '
        Me.lblUltimoAcesso.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblUltimoAcesso.Appearance.Options.UseFont = True
        Me.lblUltimoAcesso.Location = New System.Drawing.Point(3, 104)
        Me.lblUltimoAcesso.Name = "lblUltimoAcesso"
        Me.lblUltimoAcesso.Size = New System.Drawing.Size(57, 13)
        Me.lblUltimoAcesso.TabIndex = 4
        Me.lblUltimoAcesso.Text = "Acessado:"
        '
        'lblModificado
        '
        Me.lblModificado.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblModificado.Appearance.Options.UseFont = True
        Me.lblModificado.Location = New System.Drawing.Point(3, 85)
        Me.lblModificado.Name = "lblModificado"
        Me.lblModificado.Size = New System.Drawing.Size(64, 13)
        Me.lblModificado.TabIndex = 3
        Me.lblModificado.Text = "Modificado:"
        '
        'lblTamanho
        '
        Me.lblTamanho.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblTamanho.Appearance.Options.UseFont = True
        Me.lblTamanho.Location = New System.Drawing.Point(3, 66)
        Me.lblTamanho.Name = "lblTamanho"
        Me.lblTamanho.Size = New System.Drawing.Size(56, 13)
        Me.lblTamanho.TabIndex = 2
        Me.lblTamanho.Text = "Tamanho:"
        '
        'lblNomeArquivo
        '
        Me.lblNomeArquivo.Location = New System.Drawing.Point(3, 22)
        Me.lblNomeArquivo.Name = "lblNomeArquivo"
        Me.lblNomeArquivo.Size = New System.Drawing.Size(137, 13)
        Me.lblNomeArquivo.TabIndex = 1
        Me.lblNomeArquivo.Text = "Nenhum arquivo selecionado"
        '
        'lblArquivo
        '
        Me.lblArquivo.Appearance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.lblArquivo.Appearance.Options.UseFont = True
        Me.lblArquivo.Location = New System.Drawing.Point(3, 3)
        Me.lblArquivo.Name = "lblArquivo"
        Me.lblArquivo.Size = New System.Drawing.Size(47, 13)
        Me.lblArquivo.TabIndex = 0
        Me.lblArquivo.Text = "Arquivo:"
        '
        'NavBarGroupControlContainer2
        '
        Me.NavBarGroupControlContainer2.Controls.Add(Me.chkVisualizarMenu)
        Me.NavBarGroupControlContainer2.Controls.Add(Me.chkVisualizar)
        Me.NavBarGroupControlContainer2.Controls.Add(Me.cboModoExibicao)
        Me.NavBarGroupControlContainer2.Controls.Add(Me.lblExibir)
        Me.NavBarGroupControlContainer2.Name = "NavBarGroupControlContainer2"
        Me.NavBarGroupControlContainer2.Size = New System.Drawing.Size(172, 103)
        Me.NavBarGroupControlContainer2.TabIndex = 1
        '
        'chkVisualizarMenu
        '
        Me.chkVisualizarMenu.Location = New System.Drawing.Point(3, 73)
        Me.chkVisualizarMenu.Name = "chkVisualizarMenu"
        Me.chkVisualizarMenu.Properties.Caption = "Visualizar barra de menu"
        Me.chkVisualizarMenu.Size = New System.Drawing.Size(150, 19)
        Me.chkVisualizarMenu.TabIndex = 3
        '
        'chkVisualizar
        '
        Me.chkVisualizar.Location = New System.Drawing.Point(3, 48)
        Me.chkVisualizar.Name = "chkVisualizar"
        Me.chkVisualizar.Properties.Caption = "Visualizar arquivos"
        Me.chkVisualizar.Size = New System.Drawing.Size(117, 19)
        Me.chkVisualizar.TabIndex = 2
        '
        'cboModoExibicao
        '
        Me.cboModoExibicao.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboModoExibicao.EditValue = "Lista"
        Me.cboModoExibicao.Location = New System.Drawing.Point(5, 22)
        Me.cboModoExibicao.Name = "cboModoExibicao"
        Me.cboModoExibicao.Properties.AllowNullInput = DevExpress.Utils.DefaultBoolean.[False]
        Me.cboModoExibicao.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.DropDown)})
        Me.cboModoExibicao.Properties.Items.AddRange(New Object() {"Detalhes", "Ícones grandes", "Ícones pequenos", "Lista"})
        Me.cboModoExibicao.Properties.Sorted = True
        Me.cboModoExibicao.Properties.TextEditStyle = DevExpress.XtraEditors.Controls.TextEditStyles.DisableTextEditor
        Me.cboModoExibicao.Properties.UseCtrlScroll = True
        Me.cboModoExibicao.Size = New System.Drawing.Size(115, 20)
        Me.cboModoExibicao.TabIndex = 1
        '
        'lblExibir
        '
        Me.lblExibir.Location = New System.Drawing.Point(5, 3)
        Me.lblExibir.Name = "lblExibir"
        Me.lblExibir.Size = New System.Drawing.Size(87, 13)
        Me.lblExibir.TabIndex = 0
        Me.lblExibir.Text = "Modo de exibição:"
        '
        'nbgDetalhes
        '
        Me.nbgDetalhes.Caption = "Detalhes"
        Me.nbgDetalhes.ControlContainer = Me.NavBarGroupControlContainer1
        Me.nbgDetalhes.Expanded = True
        Me.nbgDetalhes.GroupClientHeight = 127
        Me.nbgDetalhes.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.ControlContainer
        Me.nbgDetalhes.Name = "nbgDetalhes"
        '
        'nbgLayout
        '
        Me.nbgLayout.Caption = "Layout"
        Me.nbgLayout.ControlContainer = Me.NavBarGroupControlContainer2
        Me.nbgLayout.Expanded = True
        Me.nbgLayout.GroupClientHeight = 105
        Me.nbgLayout.GroupStyle = DevExpress.XtraNavBar.NavBarGroupStyle.ControlContainer
        Me.nbgLayout.Name = "nbgLayout"
        '
        'nbiExportar
        '
        Me.nbiExportar.Caption = "Exportar"
        Me.nbiExportar.Name = "nbiExportar"
        '
        'nbiRenomear
        '
        Me.nbiRenomear.Caption = "Renomear"
        Me.nbiRenomear.Name = "nbiRenomear"
        '
        'sccArquivos
        '
        Me.sccArquivos.BorderStyle = DevExpress.XtraEditors.Controls.BorderStyles.Simple
        Me.sccArquivos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.sccArquivos.FixedPanel = DevExpress.XtraEditors.SplitFixedPanel.Panel2
        Me.sccArquivos.Horizontal = False
        Me.sccArquivos.Location = New System.Drawing.Point(0, 0)
        Me.sccArquivos.Name = "sccArquivos"
        '
        'sccArquivos.Panel1
        '
        Me.sccArquivos.Panel1.Controls.Add(Me.fvExibicao)
        Me.sccArquivos.Panel1.Text = "Panel1"
        '
        'sccArquivos.Panel2
        '
        Me.sccArquivos.Panel2.Controls.Add(Me.lvwFiles)
        Me.sccArquivos.Panel2.Text = "Panel2"
        Me.sccArquivos.Size = New System.Drawing.Size(637, 472)
        Me.sccArquivos.SplitterPosition = 104
        Me.sccArquivos.TabIndex = 3
        Me.sccArquivos.Text = "Arquivos"
        '
        'fvExibicao
        '
        Me.fvExibicao.BackColor = System.Drawing.Color.White
        Me.fvExibicao.Dock = System.Windows.Forms.DockStyle.Fill
        Me.fvExibicao.EnabledOpen = False
        Me.fvExibicao.EnabledSave = True
        Me.fvExibicao.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fvExibicao.Location = New System.Drawing.Point(0, 0)
        Me.fvExibicao.ModoViewImage = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.fvExibicao.Name = "fvExibicao"
        Me.fvExibicao.Size = New System.Drawing.Size(633, 358)
        Me.fvExibicao.TabIndex = 0
        '
        'lvwFiles
        '
        Me.lvwFiles.AllowColumnReorder = True
        Me.lvwFiles.AllowDrop = True
        Me.lvwFiles.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvwFiles.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.colArquivo, Me.clhModificado, Me.clhTamanho})
        Me.lvwFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lvwFiles.FullRowSelect = True
        Me.lvwFiles.GridLines = True
        Me.lvwFiles.HideSelection = False
        Me.lvwFiles.LabelEdit = True
        Me.lvwFiles.LargeImageList = Me.img32x32
        Me.lvwFiles.Location = New System.Drawing.Point(0, 0)
        Me.lvwFiles.Name = "lvwFiles"
        Me.lvwFiles.Size = New System.Drawing.Size(633, 104)
        Me.lvwFiles.SmallImageList = Me.img16x16
        Me.lvwFiles.TabIndex = 30
        Me.lvwFiles.UseCompatibleStateImageBehavior = False
        Me.lvwFiles.View = System.Windows.Forms.View.List
        '
        'colArquivo
        '
        Me.colArquivo.Text = "Nome"
        Me.colArquivo.Width = 369
        '
        'clhModificado
        '
        Me.clhModificado.Text = "Modificado"
        Me.clhModificado.Width = 105
        '
        'clhTamanho
        '
        Me.clhTamanho.Text = "Tamanho"
        Me.clhTamanho.Width = 83
        '
        'img32x32
        '
        Me.img32x32.ImageStream = CType(resources.GetObject("img32x32.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img32x32.TransparentColor = System.Drawing.Color.Transparent
        Me.img32x32.Images.SetKeyName(0, "AU.ico")
        Me.img32x32.Images.SetKeyName(1, "AVI.ico")
        Me.img32x32.Images.SetKeyName(2, "BMP.ico")
        Me.img32x32.Images.SetKeyName(3, "DEFAULT DOC.ico")
        Me.img32x32.Images.SetKeyName(4, "DEFAULT ICON.ico")
        Me.img32x32.Images.SetKeyName(5, "DLL.ico")
        Me.img32x32.Images.SetKeyName(6, "DOS BAT.ico")
        Me.img32x32.Images.SetKeyName(7, "DOS.ico")
        Me.img32x32.Images.SetKeyName(8, "GIF.ico")
        Me.img32x32.Images.SetKeyName(9, "HLP.ico")
        Me.img32x32.Images.SetKeyName(10, "HTML.ico")
        Me.img32x32.Images.SetKeyName(11, "INF.ico")
        Me.img32x32.Images.SetKeyName(12, "INI.ico")
        Me.img32x32.Images.SetKeyName(13, "IP.ico")
        Me.img32x32.Images.SetKeyName(14, "ISO.ico")
        Me.img32x32.Images.SetKeyName(15, "jpg.ico")
        Me.img32x32.Images.SetKeyName(16, "Microsoft Access File.ico")
        Me.img32x32.Images.SetKeyName(17, "Microsoft Excel File.ico")
        Me.img32x32.Images.SetKeyName(18, "Microsoft Frontpage File.ico")
        Me.img32x32.Images.SetKeyName(19, "Microsoft PowerPonit File.ico")
        Me.img32x32.Images.SetKeyName(20, "Microsoft Visio File.ico")
        Me.img32x32.Images.SetKeyName(21, "Microsoft Word File.ico")
        Me.img32x32.Images.SetKeyName(22, "MIDI.ico")
        Me.img32x32.Images.SetKeyName(23, "MOV.ico")
        Me.img32x32.Images.SetKeyName(24, "MOVIE.ico")
        Me.img32x32.Images.SetKeyName(25, "MP3.ico")
        Me.img32x32.Images.SetKeyName(26, "PDF.ico")
        Me.img32x32.Images.SetKeyName(27, "PLAYLIST1.ico")
        Me.img32x32.Images.SetKeyName(28, "PLAYLIST2.ico")
        Me.img32x32.Images.SetKeyName(29, "PLAYLIST.ico")
        Me.img32x32.Images.SetKeyName(30, "PNG.ico")
        Me.img32x32.Images.SetKeyName(31, "PSD.ico")
        Me.img32x32.Images.SetKeyName(32, "QUICKTIME.ico")
        Me.img32x32.Images.SetKeyName(33, "RA.ico")
        Me.img32x32.Images.SetKeyName(34, "RAR.ico")
        Me.img32x32.Images.SetKeyName(35, "RM.ico")
        Me.img32x32.Images.SetKeyName(36, "TIFF.ico")
        Me.img32x32.Images.SetKeyName(37, "TXT.ico")
        Me.img32x32.Images.SetKeyName(38, "URL.ico")
        Me.img32x32.Images.SetKeyName(39, "VIDEO.ico")
        Me.img32x32.Images.SetKeyName(40, "VISUAL STYLE.ico")
        Me.img32x32.Images.SetKeyName(41, "WAVE.ico")
        Me.img32x32.Images.SetKeyName(42, "WBA.ico")
        Me.img32x32.Images.SetKeyName(43, "WINAMP.ico")
        Me.img32x32.Images.SetKeyName(44, "WMA.ico")
        Me.img32x32.Images.SetKeyName(45, "WMV.ico")
        Me.img32x32.Images.SetKeyName(46, "WRITE DOC.ico")
        Me.img32x32.Images.SetKeyName(47, "ZIP.ico")
        '
        'img16x16
        '
        Me.img16x16.ImageStream = CType(resources.GetObject("img16x16.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img16x16.TransparentColor = System.Drawing.Color.Transparent
        Me.img16x16.Images.SetKeyName(0, "AU.ico")
        Me.img16x16.Images.SetKeyName(1, "AVI.ico")
        Me.img16x16.Images.SetKeyName(2, "BMP.ico")
        Me.img16x16.Images.SetKeyName(3, "DEFAULT DOC.ico")
        Me.img16x16.Images.SetKeyName(4, "DEFAULT ICON.ico")
        Me.img16x16.Images.SetKeyName(5, "DLL.ico")
        Me.img16x16.Images.SetKeyName(6, "DOS BAT.ico")
        Me.img16x16.Images.SetKeyName(7, "DOS.ico")
        Me.img16x16.Images.SetKeyName(8, "GIF.ico")
        Me.img16x16.Images.SetKeyName(9, "HLP.ico")
        Me.img16x16.Images.SetKeyName(10, "HTML.ico")
        Me.img16x16.Images.SetKeyName(11, "INF.ico")
        Me.img16x16.Images.SetKeyName(12, "INI.ico")
        Me.img16x16.Images.SetKeyName(13, "IP.ico")
        Me.img16x16.Images.SetKeyName(14, "ISO.ico")
        Me.img16x16.Images.SetKeyName(15, "jpg.ico")
        Me.img16x16.Images.SetKeyName(16, "Microsoft Access File.ico")
        Me.img16x16.Images.SetKeyName(17, "Microsoft Excel File.ico")
        Me.img16x16.Images.SetKeyName(18, "Microsoft Frontpage File.ico")
        Me.img16x16.Images.SetKeyName(19, "Microsoft PowerPonit File.ico")
        Me.img16x16.Images.SetKeyName(20, "Microsoft Visio File.ico")
        Me.img16x16.Images.SetKeyName(21, "Microsoft Word File.ico")
        Me.img16x16.Images.SetKeyName(22, "MIDI.ico")
        Me.img16x16.Images.SetKeyName(23, "MOV.ico")
        Me.img16x16.Images.SetKeyName(24, "MOVIE.ico")
        Me.img16x16.Images.SetKeyName(25, "MP3.ico")
        Me.img16x16.Images.SetKeyName(26, "PDF.ico")
        Me.img16x16.Images.SetKeyName(27, "PLAYLIST1.ico")
        Me.img16x16.Images.SetKeyName(28, "PLAYLIST2.ico")
        Me.img16x16.Images.SetKeyName(29, "PLAYLIST.ico")
        Me.img16x16.Images.SetKeyName(30, "PNG.ico")
        Me.img16x16.Images.SetKeyName(31, "PSD.ico")
        Me.img16x16.Images.SetKeyName(32, "QUICKTIME.ico")
        Me.img16x16.Images.SetKeyName(33, "RA.ico")
        Me.img16x16.Images.SetKeyName(34, "RAR.ico")
        Me.img16x16.Images.SetKeyName(35, "RM.ico")
        Me.img16x16.Images.SetKeyName(36, "TIFF.ico")
        Me.img16x16.Images.SetKeyName(37, "TXT.ico")
        Me.img16x16.Images.SetKeyName(38, "URL.ico")
        Me.img16x16.Images.SetKeyName(39, "VIDEO.ico")
        Me.img16x16.Images.SetKeyName(40, "VISUAL STYLE.ico")
        Me.img16x16.Images.SetKeyName(41, "WAVE.ico")
        Me.img16x16.Images.SetKeyName(42, "WBA.ico")
        Me.img16x16.Images.SetKeyName(43, "WINAMP.ico")
        Me.img16x16.Images.SetKeyName(44, "WMA.ico")
        Me.img16x16.Images.SetKeyName(45, "WMV.ico")
        Me.img16x16.Images.SetKeyName(46, "WRITE DOC.ico")
        Me.img16x16.Images.SetKeyName(47, "ZIP.ico")
        '
        'cmsEventosTela
        '
        Me.cmsEventosTela.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmiRecortar, Me.tsmiColar, Me.tsmiCopiar, Me.tsmDeletar, Me.tsmiEscanear, Me.ToolStripMenuItem1, Me.tsmiVisualizarAnexos, Me.tsmiExibirMenu})
        Me.cmsEventosTela.Name = "ContextMenuStrip1"
        Me.cmsEventosTela.Size = New System.Drawing.Size(184, 164)
        '
        'tsmiRecortar
        '
        Me.tsmiRecortar.Image = CType(resources.GetObject("tsmiRecortar.Image"), System.Drawing.Image)
        Me.tsmiRecortar.Name = "tsmiRecortar"
        Me.tsmiRecortar.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.X), System.Windows.Forms.Keys)
        Me.tsmiRecortar.Size = New System.Drawing.Size(183, 22)
        Me.tsmiRecortar.Text = "Recortar"
        '
        'tsmiColar
        '
        Me.tsmiColar.Image = CType(resources.GetObject("tsmiColar.Image"), System.Drawing.Image)
        Me.tsmiColar.Name = "tsmiColar"
        Me.tsmiColar.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.V), System.Windows.Forms.Keys)
        Me.tsmiColar.Size = New System.Drawing.Size(183, 22)
        Me.tsmiColar.Text = "Colar"
        '
        'tsmiCopiar
        '
        Me.tsmiCopiar.Image = CType(resources.GetObject("tsmiCopiar.Image"), System.Drawing.Image)
        Me.tsmiCopiar.Name = "tsmiCopiar"
        Me.tsmiCopiar.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.C), System.Windows.Forms.Keys)
        Me.tsmiCopiar.Size = New System.Drawing.Size(183, 22)
        Me.tsmiCopiar.Text = "Copiar"
        '
        'tsmDeletar
        '
        Me.tsmDeletar.Image = CType(resources.GetObject("tsmDeletar.Image"), System.Drawing.Image)
        Me.tsmDeletar.Name = "tsmDeletar"
        Me.tsmDeletar.ShortcutKeys = System.Windows.Forms.Keys.Delete
        Me.tsmDeletar.Size = New System.Drawing.Size(183, 22)
        Me.tsmDeletar.Text = "Deletar"
        '
        'tsmiEscanear
        '
        Me.tsmiEscanear.Image = CType(resources.GetObject("tsmiEscanear.Image"), System.Drawing.Image)
        Me.tsmiEscanear.Name = "tsmiEscanear"
        Me.tsmiEscanear.Size = New System.Drawing.Size(183, 22)
        Me.tsmiEscanear.Text = "Escanear"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(180, 6)
        '
        'tsmiVisualizarAnexos
        '
        Me.tsmiVisualizarAnexos.Checked = True
        Me.tsmiVisualizarAnexos.CheckOnClick = True
        Me.tsmiVisualizarAnexos.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsmiVisualizarAnexos.Name = "tsmiVisualizarAnexos"
        Me.tsmiVisualizarAnexos.Size = New System.Drawing.Size(183, 22)
        Me.tsmiVisualizarAnexos.Text = "Visualizar Anexos"
        '
        'tsmiExibirMenu
        '
        Me.tsmiExibirMenu.Checked = True
        Me.tsmiExibirMenu.CheckOnClick = True
        Me.tsmiExibirMenu.CheckState = System.Windows.Forms.CheckState.Checked
        Me.tsmiExibirMenu.Name = "tsmiExibirMenu"
        Me.tsmiExibirMenu.Size = New System.Drawing.Size(183, 22)
        Me.tsmiExibirMenu.Text = "Barra de visualização"
        '
        'ucAnexarArquivos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ContextMenuStrip = Me.cmsEventosTela
        Me.Controls.Add(Me.sccMenu)
        Me.Name = "ucAnexarArquivos"
        Me.Size = New System.Drawing.Size(819, 472)
        CType(Me.sccMenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sccMenu.ResumeLayout(False)
        CType(Me.NavBarControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.NavBarControl1.ResumeLayout(False)
        Me.NavBarGroupControlContainer1.ResumeLayout(False)
        Me.NavBarGroupControlContainer1.PerformLayout()
        Me.NavBarGroupControlContainer2.ResumeLayout(False)
        Me.NavBarGroupControlContainer2.PerformLayout()
        CType(Me.chkVisualizarMenu.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chkVisualizar.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cboModoExibicao.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sccArquivos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.sccArquivos.ResumeLayout(False)
        Me.cmsEventosTela.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fbdControle As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents ofdControle As System.Windows.Forms.OpenFileDialog
    Friend WithEvents sccMenu As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents NavBarControl1 As DevExpress.XtraNavBar.NavBarControl
    Friend WithEvents nbgAcoes As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents nbgDetalhes As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents nbgLayout As DevExpress.XtraNavBar.NavBarGroup
    Friend WithEvents sccArquivos As DevExpress.XtraEditors.SplitContainerControl
    Friend WithEvents lvwFiles As System.Windows.Forms.ListView
    Friend WithEvents colArquivo As System.Windows.Forms.ColumnHeader
    Friend WithEvents clhModificado As System.Windows.Forms.ColumnHeader
    Friend WithEvents clhTamanho As System.Windows.Forms.ColumnHeader
    Friend WithEvents nbiAdicionar As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiAbrir As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiExportar As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiRecortar As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiColar As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiRenomear As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiExcluir As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents nbiEscanear As DevExpress.XtraNavBar.NavBarItem
    Friend WithEvents NavBarGroupControlContainer1 As DevExpress.XtraNavBar.NavBarGroupControlContainer
    Friend WithEvents lblArquivo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblUltimoAcesso As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblModificado As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblTamanho As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblNomeArquivo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblTipo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblTipoArquivo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblUltimoAcessoArquivo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblModificadoArquivo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents lblTamanhoArquivo As DevExpress.XtraEditors.LabelControl
    Friend WithEvents NavBarGroupControlContainer2 As DevExpress.XtraNavBar.NavBarGroupControlContainer
    Friend WithEvents cboModoExibicao As DevExpress.XtraEditors.ComboBoxEdit
    Friend WithEvents lblExibir As DevExpress.XtraEditors.LabelControl
    Friend WithEvents cmsEventosTela As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmiRecortar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiColar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiCopiar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents fvExibicao As FileView
    Friend WithEvents img32x32 As System.Windows.Forms.ImageList
    Friend WithEvents img16x16 As System.Windows.Forms.ImageList
    Friend WithEvents chkVisualizar As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents tsmDeletar As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiEscanear As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents tsmiVisualizarAnexos As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmiExibirMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents chkVisualizarMenu As DevExpress.XtraEditors.CheckEdit
    Friend WithEvents nbiCopiar As DevExpress.XtraNavBar.NavBarItem
End Class
