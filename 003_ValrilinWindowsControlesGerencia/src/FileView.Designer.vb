<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FileView
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Catch ex As Exception
        Finally
            MyBase.Dispose(disposing)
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FileView))
        Dim tapFpsFileViewExibitor As FarPoint.Win.Spread.TipAppearance = New FarPoint.Win.Spread.TipAppearance
        Me.rtbView = New System.Windows.Forms.RichTextBox
        Me.wbbView = New System.Windows.Forms.WebBrowser
        Me.pcbView = New System.Windows.Forms.PictureBox
        Me.cmsImageView = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mniImageCenter = New System.Windows.Forms.ToolStripMenuItem
        Me.mniImageEstendido = New System.Windows.Forms.ToolStripMenuItem
        Me.mniImageNormal = New System.Windows.Forms.ToolStripMenuItem
        Me.mniImageAmpliado = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mniImageSalvarComo = New System.Windows.Forms.ToolStripMenuItem
        Me.lblInfo = New System.Windows.Forms.Label
        Me.img24x24 = New System.Windows.Forms.ImageList(Me.components)
        Me.fpsVisualizadorExcel = New FarPoint.Win.Spread.FpSpread
        Me.tcVisualizadorWord = New TXTextControl.TextControl
        CType(Me.pcbView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmsImageView.SuspendLayout()
        CType(Me.fpsVisualizadorExcel, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'rtbView
        '
        Me.rtbView.BackColor = System.Drawing.Color.White
        Me.rtbView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbView.Location = New System.Drawing.Point(6, 3)
        Me.rtbView.Name = "rtbView"
        Me.rtbView.ReadOnly = True
        Me.rtbView.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.ForcedVertical
        Me.rtbView.Size = New System.Drawing.Size(182, 75)
        Me.rtbView.TabIndex = 35
        Me.rtbView.Text = "Exemplo de texto" & Global.Microsoft.VisualBasic.ChrW(10) & "Aqui ficará uma pré-visualização do texto do arquivo" & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(10) & "Pode ser tanto RTF quant" & _
            "o um texto normal"
        Me.rtbView.Visible = False
        '
        'wbbView
        '
        Me.wbbView.AllowWebBrowserDrop = False
        Me.wbbView.Location = New System.Drawing.Point(194, 3)
        Me.wbbView.MinimumSize = New System.Drawing.Size(20, 22)
        Me.wbbView.Name = "wbbView"
        Me.wbbView.Size = New System.Drawing.Size(182, 75)
        Me.wbbView.TabIndex = 34
        Me.wbbView.Url = New System.Uri("", System.UriKind.Relative)
        Me.wbbView.Visible = False
        Me.wbbView.WebBrowserShortcutsEnabled = False
        '
        'pcbView
        '
        Me.pcbView.BackColor = System.Drawing.Color.Transparent
        Me.pcbView.ContextMenuStrip = Me.cmsImageView
        Me.pcbView.Image = CType(resources.GetObject("pcbView.Image"), System.Drawing.Image)
        Me.pcbView.InitialImage = CType(resources.GetObject("pcbView.InitialImage"), System.Drawing.Image)
        Me.pcbView.Location = New System.Drawing.Point(382, 3)
        Me.pcbView.Name = "pcbView"
        Me.pcbView.Size = New System.Drawing.Size(182, 75)
        Me.pcbView.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pcbView.TabIndex = 33
        Me.pcbView.TabStop = False
        Me.pcbView.Visible = False
        Me.pcbView.WaitOnLoad = True
        '
        'cmsImageView
        '
        Me.cmsImageView.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mniImageCenter, Me.mniImageEstendido, Me.mniImageNormal, Me.mniImageAmpliado, Me.ToolStripSeparator1, Me.mniImageSalvarComo})
        Me.cmsImageView.Name = "cmsImageView"
        Me.cmsImageView.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        Me.cmsImageView.ShowCheckMargin = True
        Me.cmsImageView.ShowImageMargin = False
        Me.cmsImageView.Size = New System.Drawing.Size(149, 120)
        '
        'mniImageCenter
        '
        Me.mniImageCenter.Checked = True
        Me.mniImageCenter.CheckState = System.Windows.Forms.CheckState.Checked
        Me.mniImageCenter.Name = "mniImageCenter"
        Me.mniImageCenter.Size = New System.Drawing.Size(148, 22)
        Me.mniImageCenter.Text = "Centralizado"
        '
        'mniImageEstendido
        '
        Me.mniImageEstendido.Name = "mniImageEstendido"
        Me.mniImageEstendido.Size = New System.Drawing.Size(148, 22)
        Me.mniImageEstendido.Text = "Estendido"
        '
        'mniImageNormal
        '
        Me.mniImageNormal.Name = "mniImageNormal"
        Me.mniImageNormal.Size = New System.Drawing.Size(148, 22)
        Me.mniImageNormal.Text = "Normal"
        '
        'mniImageAmpliado
        '
        Me.mniImageAmpliado.Name = "mniImageAmpliado"
        Me.mniImageAmpliado.Size = New System.Drawing.Size(148, 22)
        Me.mniImageAmpliado.Text = "Ampliado"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(145, 6)
        '
        'mniImageSalvarComo
        '
        Me.mniImageSalvarComo.Name = "mniImageSalvarComo"
        Me.mniImageSalvarComo.Size = New System.Drawing.Size(148, 22)
        Me.mniImageSalvarComo.Text = "Salvar como..."
        '
        'lblInfo
        '
        Me.lblInfo.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblInfo.Font = New System.Drawing.Font("Calibri", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInfo.ForeColor = System.Drawing.Color.DimGray
        Me.lblInfo.Location = New System.Drawing.Point(0, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(692, 643)
        Me.lblInfo.TabIndex = 37
        Me.lblInfo.Text = "Nenhum arquivo selecionado"
        Me.lblInfo.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'img24x24
        '
        Me.img24x24.ImageStream = CType(resources.GetObject("img24x24.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.img24x24.TransparentColor = System.Drawing.Color.Transparent
        Me.img24x24.Images.SetKeyName(0, "document_add.png")
        Me.img24x24.Images.SetKeyName(1, "document_error.png")
        Me.img24x24.Images.SetKeyName(2, "clipboard_empty.png")
        '
        'fpsVisualizadorExcel
        '
        Me.fpsVisualizadorExcel.AccessibleDescription = "fpsVisualizadorExcel"
        Me.fpsVisualizadorExcel.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.fpsVisualizadorExcel.Location = New System.Drawing.Point(194, 84)
        Me.fpsVisualizadorExcel.Name = "fpsVisualizadorExcel"
        Me.fpsVisualizadorExcel.Size = New System.Drawing.Size(182, 75)
        Me.fpsVisualizadorExcel.TabIndex = 38
        tapFpsFileViewExibitor.BackColor = System.Drawing.SystemColors.Info
        tapFpsFileViewExibitor.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        tapFpsFileViewExibitor.ForeColor = System.Drawing.SystemColors.InfoText
        Me.fpsVisualizadorExcel.TextTipAppearance = tapFpsFileViewExibitor
        Me.fpsVisualizadorExcel.Visible = False
        Me.fpsVisualizadorExcel.ActiveSheetIndex = -1
        '
        'tcVisualizadorWord
        '
        Me.tcVisualizadorWord.BorderStyle = TXTextControl.BorderStyle.FixedSingle
        Me.tcVisualizadorWord.EditMode = TXTextControl.EditMode.ReadOnly
        Me.tcVisualizadorWord.Font = New System.Drawing.Font("Arial", 10.0!)
        Me.tcVisualizadorWord.Location = New System.Drawing.Point(6, 84)
        Me.tcVisualizadorWord.Name = "tcVisualizadorWord"
        Me.tcVisualizadorWord.PageMargins.Bottom = 79
        Me.tcVisualizadorWord.PageMargins.Left = 79
        Me.tcVisualizadorWord.PageMargins.Right = 79
        Me.tcVisualizadorWord.PageMargins.Top = 79
        Me.tcVisualizadorWord.Size = New System.Drawing.Size(182, 75)
        Me.tcVisualizadorWord.TabIndex = 39
        Me.tcVisualizadorWord.ViewMode = CType(256, TXTextControl.ViewMode)
        Me.tcVisualizadorWord.Visible = False
        '
        'FileView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.lblInfo)
        Me.Controls.Add(Me.rtbView)
        Me.Controls.Add(Me.wbbView)
        Me.Controls.Add(Me.pcbView)
        Me.Controls.Add(Me.tcVisualizadorWord)
        Me.Controls.Add(Me.fpsVisualizadorExcel)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FileView"
        Me.Size = New System.Drawing.Size(692, 643)
        CType(Me.pcbView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmsImageView.ResumeLayout(False)
        CType(Me.fpsVisualizadorExcel, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents rtbView As System.Windows.Forms.RichTextBox
    Friend WithEvents wbbView As System.Windows.Forms.WebBrowser
    Friend WithEvents pcbView As System.Windows.Forms.PictureBox
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents img24x24 As System.Windows.Forms.ImageList
    Friend WithEvents cmsImageView As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mniImageCenter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mniImageEstendido As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mniImageNormal As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mniImageAmpliado As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mniImageSalvarComo As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents fpsVisualizadorExcel As FarPoint.Win.Spread.FpSpread
    Friend WithEvents tcVisualizadorWord As TXTextControl.TextControl

End Class
