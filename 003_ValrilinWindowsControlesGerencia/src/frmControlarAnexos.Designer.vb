<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmControlarAnexos
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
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
        Me.Tema = New DevExpress.LookAndFeel.DefaultLookAndFeel(Me.components)
        Me.UcAnexarArquivos1 = New Valrilin.Windows.Controles.GerenciarAnexos.ucAnexarArquivos
        Me.SuspendLayout()
        '
        'Tema
        '
        Me.Tema.LookAndFeel.SkinName = "Blue"
        '
        'UcAnexarArquivos1
        '
        Me.UcAnexarArquivos1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UcAnexarArquivos1.ExibirAnexos = True
        Me.UcAnexarArquivos1.ExibirMenu = True
        Me.UcAnexarArquivos1.ExibirPrimeiroAnexo = True
        Me.UcAnexarArquivos1.Location = New System.Drawing.Point(0, 0)
        Me.UcAnexarArquivos1.LookAndFeel.SkinName = "Blue"
        Me.UcAnexarArquivos1.Name = "UcAnexarArquivos1"
        Me.UcAnexarArquivos1.NomeArqTemp = ""
        Me.UcAnexarArquivos1.PathSalvar = ""
        Me.UcAnexarArquivos1.PermitirAlteracoes = True
        Me.UcAnexarArquivos1.Size = New System.Drawing.Size(1049, 629)
        Me.UcAnexarArquivos1.TabIndex = 0
        '
        'frmControlarAnexos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1049, 629)
        Me.Controls.Add(Me.UcAnexarArquivos1)
        Me.Name = "frmControlarAnexos"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Controlador de Anexo"
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents UcAnexarArquivos1 As Valrilin.Windows.Controles.GerenciarAnexos.ucAnexarArquivos
    Friend WithEvents Tema As DevExpress.LookAndFeel.DefaultLookAndFeel
End Class
