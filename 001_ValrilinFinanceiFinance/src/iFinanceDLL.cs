/*
 * Runs a Windows Forms window that finds iFinance devices on the local network through Bonjour,
 * fills in the chosen device's IP and port, and runs a two-way sync on a worker thread. Selecting
 * a list entry starts a Resolve. Its callback records the port and issues an A-record query, whose
 * callback writes the address and port into the text boxes. The Sincronizar button parses those
 * boxes into a PeerData and hands it to IniciaSincronizacao. That method downloads a zip from the
 * device, unzips it, imports its SQLite file through clsGerenciador, zips the folder again and
 * uploads it back. StatusImportacao is the shared state: setting it enables or disables the
 * controls, and while it is Processando the form refuses to close; the worker updates progress and
 * closes the form through Invoke-based helpers.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Threading;
using System.IO;


namespace Valrilin.Finance.iFinance
{
    #region Estruturas relacionadas ao Dispositivo

    /// <summary>
    /// One Bonjour-discovered device as shown in the list box; ToString returns Name, so the list
    /// displays the service name. Identity is the Name alone, so InterfaceIndex, Type, Domain,
    /// Address and Port can differ between two "equal" peers.
    /// </summary>
    public class PeerData
    {
        public uint InterfaceIndex;
        public string Name;
        public string Type;
        public string Domain;
        public System.Net.IPAddress Address;
        public int Port;

        public override string ToString()
        {
            return Name;
        }

        /// <summary>
        /// Two peers are equal when their names match with ordinal, case-sensitive string equality.
        /// DispositivoDesconectado relies on this to remove a list entry using a freshly built
        /// PeerData that is not the same instance.
        /// </summary>
        public override bool Equals(object other)
        {
            bool isEqual = false;

            if (other != null)
            {
                if (object.ReferenceEquals(this, other))
                {
                    isEqual = true;
                }
                else if (other is PeerData)
                {
                    PeerData otherPeer = (PeerData)other;
                    isEqual = (Name == otherPeer.Name);
                }
            }

            return isEqual;
        }

        /// <summary>
        /// Hashes the Name to stay consistent with Equals; the Name must be set before the peer is
        /// hashed.
        /// </summary>
        public override int GetHashCode()
        {
            return Name.GetHashCode();
        }
    }
    #endregion

    public partial class frmPrincipal : System.Windows.Forms.Form
    {
        #region Controles

        private System.Windows.Forms.ListBox lbDispositivos;
        private System.Windows.Forms.GroupBox gbDispositivos;
        private System.Windows.Forms.Button btnSincronizar;
        private System.Windows.Forms.Label lblSelDisp;
        private System.Windows.Forms.Label lblSelData;
        private System.Windows.Forms.Label lblDe;
        private System.Windows.Forms.Label lblAte;
        private System.Windows.Forms.Button btnSair;

        private System.Windows.Forms.ProgressBar pbImportacao;
        private System.Windows.Forms.Label lblAcaoAtual;
        public System.Windows.Forms.DateTimePicker dtpInicio;
        public DateTimePicker dtpFim;
        private System.Windows.Forms.Label lblCorrentista;
        private System.Windows.Forms.ComboBox cboCorrentista;
        private System.Windows.Forms.GroupBox gcIP;
        private System.Windows.Forms.TextBox txtIP;
        private System.Windows.Forms.TextBox txtPorta;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Label label1;
        private Label lblVersao;
        #endregion

        #region Enum e variáveis
        /// <summary>
        /// Processando disables the input controls and blocks closing the form. Aguardando is set
        /// when a sync is requested and becomes Sucesso if the form closes before any sync starts.
        /// </summary>
        public enum eStatus
        {
            Sucesso,
            Erro,
            Processando,
            Aguardando
        }

        /// <summary>
        /// Path of the SQLite file extracted from the device's zip; IniciaSincronizacao sets it
        /// just before the import.
        /// </summary>
        private string _CaminhoLite;
        /// <summary>
        /// Path of the Access database, passed to both clsConexao and the importer.
        /// </summary>
        private string _Caminho;
        private string _Usuario;
        private clsGerenciador _Gerenciador;
        private eStatus _StatusImportacao;
        private List<string> _ListaContas;
        private bool _IsEnterprise;
        /// <summary>
        /// Loaded at most once, by the IsEnterprise setter, and then reused each time the combo is
        /// refilled.
        /// </summary>
        private List<clsCorrentista> _ListaCorrentistas;
        #endregion

        #region Construtor
        /// <summary>
        /// Opens a test Access connection only to surface errors early. A failure shows a message,
        /// but construction still continues and the form still opens.
        /// </summary>
        public frmPrincipal(string Caminho, clsGerenciador Gerenciador, string Usuario, bool isEnterprise)
        {
            // Must run before the property assignments below, because the IsEnterprise setter
            // touches lblCorrentista and cboCorrentista.
            InitializeComponent();

            try
            {
                Console.Write(clsConexao.GetConexao(Caminho, clsConexao.eTipoConexao.Access).State.ToString());
            }
            catch (Exception ex)
            {
                MessageBox.Show("Ocorreu um erro ao abrir a conexão com o banco de dados do Finance.\n" + ex.Message, "Erro ao Conectar no Banco de Dados", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
            
            this.Caminho = Caminho;
            this.CaminhoLite = CaminhoLite;
            this.Gerenciador = Gerenciador;
            this.Usuario = Usuario;
            this.IsEnterprise = isEnterprise;

            // Stores the user on clsConexao's static member, so later connections made anywhere
            // share this user.
            clsConexao.Usuario = Usuario;
        }
        #endregion

        #region Propriedades

        public List<string> ListaContas
        {
            get { return _ListaContas; }
            set { _ListaContas = value; }
        }

        /// <summary>
        /// Every assignment, including from the sync thread, re-evaluates which controls are
        /// enabled through HabilitarComponentes, which marshals to the UI thread itself.
        /// </summary>
        public eStatus StatusImportacao
        {
            get { return _StatusImportacao; }
            set 
            {
                _StatusImportacao = value;
                HabilitarComponentes();
            }
        }

        public clsGerenciador Gerenciador
        {
            get { return _Gerenciador; }
            set { _Gerenciador = value; }
        }

        public string CaminhoLite
        {
            get { return _CaminhoLite; }
            set { _CaminhoLite = value; }
        }

        public string Caminho
        {
            get { return _Caminho; }
            set { _Caminho = value; }
        }

        public string Usuario
        {
            get { return _Usuario; }
            set { _Usuario = value; }
        }

        /// <summary>
        /// Shows the correntista controls only in enterprise mode. When it is on, the setter fills
        /// the combo from the cached list and preselects the first entry, so GetCorrentista returns
        /// null only when the list is empty or enterprise mode is off.
        /// </summary>
        public bool IsEnterprise
        {
            get { return _IsEnterprise; }
            set 
            {
                lblCorrentista.Visible = value;
                cboCorrentista.Visible = value;

                _IsEnterprise = value;
                
                if (_IsEnterprise)
                {
                    if (ListaCorrentistas == null)
                    {
                        ListaCorrentistas = clsCorrentista.GetCorrentistas();
                    }
                    // Clearing first keeps repeated assignments of true from adding the same
                    // correntistas twice.
                    cboCorrentista.Items.Clear();
                    ListaCorrentistas.ForEach((objCorrentista) => { cboCorrentista.Items.Add(objCorrentista); });
                    if (cboCorrentista.Items.Count > 0) cboCorrentista.SelectedIndex = 0;
                }
            }
        }

        public List<clsCorrentista> ListaCorrentistas
        {
            get { return _ListaCorrentistas; }
            set { _ListaCorrentistas = value; }
        }
        #endregion

        /// <summary>
        /// Standard designer disposal: disposes the components container, then the form.
        /// </summary>
        protected override void Dispose( bool disposing )
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }

        /// <summary>
        /// Designer layout. The progress bar Maximum is 32, which caps IncrementarPB. dtpFim and
        /// its label are hidden, but dtpFim's value is still sent to the importer, so it stays at
        /// the picker's default unless set in code.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmPrincipal));
            this.lbDispositivos = new System.Windows.Forms.ListBox();
            this.gbDispositivos = new System.Windows.Forms.GroupBox();
            this.btnSincronizar = new System.Windows.Forms.Button();
            this.dtpInicio = new System.Windows.Forms.DateTimePicker();
            this.lblSelDisp = new System.Windows.Forms.Label();
            this.lblSelData = new System.Windows.Forms.Label();
            this.lblDe = new System.Windows.Forms.Label();
            this.lblAte = new System.Windows.Forms.Label();
            this.btnSair = new System.Windows.Forms.Button();
            this.dtpFim = new System.Windows.Forms.DateTimePicker();
            this.pbImportacao = new System.Windows.Forms.ProgressBar();
            this.lblAcaoAtual = new System.Windows.Forms.Label();
            this.lblCorrentista = new System.Windows.Forms.Label();
            this.cboCorrentista = new System.Windows.Forms.ComboBox();
            this.gcIP = new System.Windows.Forms.GroupBox();
            this.txtPorta = new System.Windows.Forms.TextBox();
            this.label2 = new System.Windows.Forms.Label();
            this.label1 = new System.Windows.Forms.Label();
            this.txtIP = new System.Windows.Forms.TextBox();
            this.lblVersao = new System.Windows.Forms.Label();
            this.gbDispositivos.SuspendLayout();
            this.gcIP.SuspendLayout();
            this.SuspendLayout();
            // 
            // lbDispositivos
            // 
            this.lbDispositivos.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lbDispositivos.FormattingEnabled = true;
            this.lbDispositivos.Location = new System.Drawing.Point(3, 16);
            this.lbDispositivos.Name = "lbDispositivos";
            this.lbDispositivos.Size = new System.Drawing.Size(457, 56);
            this.lbDispositivos.TabIndex = 0;
            this.lbDispositivos.SelectedIndexChanged += new System.EventHandler(this.lbDispositivos_SelectedIndexChanged);
            // 
            // gbDispositivos
            // 
            this.gbDispositivos.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
                        | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gbDispositivos.Controls.Add(this.lbDispositivos);
            this.gbDispositivos.Location = new System.Drawing.Point(12, 33);
            this.gbDispositivos.Name = "gbDispositivos";
            this.gbDispositivos.Size = new System.Drawing.Size(463, 75);
            this.gbDispositivos.TabIndex = 1;
            this.gbDispositivos.TabStop = false;
            this.gbDispositivos.Text = "Dispositivos encontrados:";
            // 
            // btnSincronizar
            // 
            this.btnSincronizar.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSincronizar.Location = new System.Drawing.Point(248, 282);
            this.btnSincronizar.Name = "btnSincronizar";
            this.btnSincronizar.Size = new System.Drawing.Size(114, 23);
            this.btnSincronizar.TabIndex = 0;
            this.btnSincronizar.Text = "Sincronizar";
            this.btnSincronizar.UseVisualStyleBackColor = true;
            this.btnSincronizar.Click += new System.EventHandler(this.btnSincronizar_Click);
            // 
            // dtpInicio
            // 
            this.dtpInicio.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.dtpInicio.Checked = false;
            this.dtpInicio.CustomFormat = "";
            this.dtpInicio.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpInicio.Location = new System.Drawing.Point(74, 190);
            this.dtpInicio.Name = "dtpInicio";
            this.dtpInicio.Size = new System.Drawing.Size(107, 20);
            this.dtpInicio.TabIndex = 1;
            // 
            // lblSelDisp
            // 
            this.lblSelDisp.AutoSize = true;
            this.lblSelDisp.Location = new System.Drawing.Point(12, 9);
            this.lblSelDisp.Name = "lblSelDisp";
            this.lblSelDisp.Size = new System.Drawing.Size(241, 13);
            this.lblSelDisp.TabIndex = 2;
            this.lblSelDisp.Text = "Selecione o dispositivo desejado para sincronizar:";
            // 
            // lblSelData
            // 
            this.lblSelData.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblSelData.AutoSize = true;
            this.lblSelData.Location = new System.Drawing.Point(12, 173);
            this.lblSelData.Name = "lblSelData";
            this.lblSelData.Size = new System.Drawing.Size(323, 13);
            this.lblSelData.TabIndex = 3;
            this.lblSelData.Text = "Selecione o período desejado para enviar os dados ao Dispositivo:";
            // 
            // lblDe
            // 
            this.lblDe.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblDe.AutoSize = true;
            this.lblDe.Location = new System.Drawing.Point(12, 194);
            this.lblDe.Name = "lblDe";
            this.lblDe.Size = new System.Drawing.Size(58, 13);
            this.lblDe.TabIndex = 4;
            this.lblDe.Text = "A partir de:";
            // 
            // lblAte
            // 
            this.lblAte.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblAte.AutoSize = true;
            this.lblAte.Location = new System.Drawing.Point(194, 194);
            this.lblAte.Name = "lblAte";
            this.lblAte.Size = new System.Drawing.Size(26, 13);
            this.lblAte.TabIndex = 5;
            this.lblAte.Text = "Até:";
            this.lblAte.Visible = false;
            // 
            // btnSair
            // 
            this.btnSair.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnSair.Location = new System.Drawing.Point(368, 282);
            this.btnSair.Name = "btnSair";
            this.btnSair.Size = new System.Drawing.Size(106, 23);
            this.btnSair.TabIndex = 7;
            this.btnSair.Text = "Sair";
            this.btnSair.UseVisualStyleBackColor = true;
            this.btnSair.Click += new System.EventHandler(this.btnSair_Click);
            // 
            // dtpFim
            // 
            this.dtpFim.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.dtpFim.CustomFormat = "";
            this.dtpFim.Format = System.Windows.Forms.DateTimePickerFormat.Short;
            this.dtpFim.Location = new System.Drawing.Point(228, 190);
            this.dtpFim.Name = "dtpFim";
            this.dtpFim.Size = new System.Drawing.Size(107, 20);
            this.dtpFim.TabIndex = 8;
            this.dtpFim.Visible = false;
            // 
            // pbImportacao
            // 
            this.pbImportacao.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.pbImportacao.Location = new System.Drawing.Point(12, 263);
            this.pbImportacao.Maximum = 32;
            this.pbImportacao.Name = "pbImportacao";
            this.pbImportacao.Size = new System.Drawing.Size(463, 10);
            this.pbImportacao.TabIndex = 9;
            // 
            // lblAcaoAtual
            // 
            this.lblAcaoAtual.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblAcaoAtual.AutoSize = true;
            this.lblAcaoAtual.Enabled = false;
            this.lblAcaoAtual.Location = new System.Drawing.Point(12, 244);
            this.lblAcaoAtual.Name = "lblAcaoAtual";
            this.lblAcaoAtual.Size = new System.Drawing.Size(103, 13);
            this.lblAcaoAtual.TabIndex = 10;
            this.lblAcaoAtual.Text = "Aguardando início...";
            // 
            // lblCorrentista
            // 
            this.lblCorrentista.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.lblCorrentista.AutoSize = true;
            this.lblCorrentista.Location = new System.Drawing.Point(12, 219);
            this.lblCorrentista.Name = "lblCorrentista";
            this.lblCorrentista.Size = new System.Drawing.Size(60, 13);
            this.lblCorrentista.TabIndex = 11;
            this.lblCorrentista.Text = "Correntista:";
            // 
            // cboCorrentista
            // 
            this.cboCorrentista.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.cboCorrentista.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.cboCorrentista.FormattingEnabled = true;
            this.cboCorrentista.Location = new System.Drawing.Point(74, 215);
            this.cboCorrentista.Name = "cboCorrentista";
            this.cboCorrentista.Size = new System.Drawing.Size(261, 21);
            this.cboCorrentista.TabIndex = 12;
            // 
            // gcIP
            // 
            this.gcIP.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)
                        | System.Windows.Forms.AnchorStyles.Right)));
            this.gcIP.Controls.Add(this.txtPorta);
            this.gcIP.Controls.Add(this.label2);
            this.gcIP.Controls.Add(this.label1);
            this.gcIP.Controls.Add(this.txtIP);
            this.gcIP.Location = new System.Drawing.Point(12, 114);
            this.gcIP.Name = "gcIP";
            this.gcIP.Size = new System.Drawing.Size(463, 45);
            this.gcIP.TabIndex = 13;
            this.gcIP.TabStop = false;
            this.gcIP.Text = "IP do Dispositivo:";
            // 
            // txtPorta
            // 
            this.txtPorta.Location = new System.Drawing.Point(171, 19);
            this.txtPorta.Name = "txtPorta";
            this.txtPorta.Size = new System.Drawing.Size(37, 20);
            this.txtPorta.TabIndex = 16;
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Location = new System.Drawing.Point(155, 22);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(10, 13);
            this.label2.TabIndex = 15;
            this.label2.Text = ":";
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(6, 22);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(38, 13);
            this.label1.TabIndex = 14;
            this.label1.Text = "http://";
            // 
            // txtIP
            // 
            this.txtIP.Location = new System.Drawing.Point(46, 19);
            this.txtIP.Name = "txtIP";
            this.txtIP.Size = new System.Drawing.Size(88, 20);
            this.txtIP.TabIndex = 14;
            // 
            // lblVersao
            // 
            this.lblVersao.Anchor = (System.Windows.Forms.AnchorStyles)(System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right);
            this.lblVersao.Enabled = false;
            this.lblVersao.Location = new System.Drawing.Point(294, 9);
            this.lblVersao.Name = "lblVersao";
            this.lblVersao.Size = new System.Drawing.Size(181, 13);
            this.lblVersao.TabIndex = 14;
            this.lblVersao.Text = "Versão da DLL: 10.10.10";
            this.lblVersao.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // frmPrincipal
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(486, 310);
            this.Controls.Add(this.lblVersao);
            this.Controls.Add(this.gcIP);
            this.Controls.Add(this.cboCorrentista);
            this.Controls.Add(this.lblCorrentista);
            this.Controls.Add(this.lblAcaoAtual);
            this.Controls.Add(this.pbImportacao);
            this.Controls.Add(this.dtpFim);
            this.Controls.Add(this.btnSair);
            this.Controls.Add(this.lblAte);
            this.Controls.Add(this.lblDe);
            this.Controls.Add(this.lblSelData);
            this.Controls.Add(this.btnSincronizar);
            this.Controls.Add(this.dtpInicio);
            this.Controls.Add(this.lblSelDisp);
            this.Controls.Add(this.gbDispositivos);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "frmPrincipal";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Sincronizar iFinance";
            this.Load += new System.EventHandler(this.frmPrincipal_Load);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.frmPrincipal_FormClosing);
            this.gbDispositivos.ResumeLayout(false);
            this.gcIP.ResumeLayout(false);
            this.gcIP.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        /// <summary>
        /// Validates the IP and port boxes on the UI thread, then runs the sync on a new thread so
        /// the window keeps repainting. Parse failures, such as "abc" in the port box, land in the
        /// catch below and never start the thread.
        /// </summary>
        private void btnSincronizar_Click(object sender, EventArgs e)
        {
            // Marks a pending request before validation, so closing after a rejected click still
            // turns the status into Sucesso.
            StatusImportacao = eStatus.Aguardando;

            if (txtIP.Text.Trim().Equals("") || txtPorta.Text.Trim().Equals(""))
            {
                MessageBox.Show("Digite o IP e a Porta ou selecione o Dispositivo que deseja sincronizar com o Finance.", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                pbImportacao.Value = 0;
                return;
            }

            try
            {
                pbImportacao.Value = 0;

                PeerData objPeer = new PeerData();
                // IPAddress.Parse throws a FormatException on text that is not an address. That
                // exception is reported by the catch block.
                objPeer.Address = System.Net.IPAddress.Parse(txtIP.Text);
                objPeer.Port = Int32.Parse(txtPorta.Text);
                // The name comes from the list selection, not from the typed IP. A manually
                // entered address with nothing selected syncs with a null device name.
                objPeer.Name = lbDispositivos.SelectedItem != null ? ((PeerData)lbDispositivos.SelectedItem).Name : null;

                //Iniciar a Thread de Sincronizacao
                Thread t = new Thread(new ParameterizedThreadStart(IniciaSincronizacao));
                t.Start(objPeer);
            }
            catch (Exception ex)
            {
                MessageBox.Show("Ocorreu um erro ao efetuar a importação: " + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                pbImportacao.Value = 0;
                lblAcaoAtual.Text = "Erro ao sincronizar.";
            }
        }

        /// <summary>
        /// Worker-thread body. Each stage must finish before the next begins: clear the temporary
        /// files, download, unzip, import, delete the old zip, rezip the folder, upload, then close
        /// the form. Any exception sets Erro, which re-enables the controls, and shows its message.
        /// </summary>
        private void IniciaSincronizacao(Object objIphoneThread)
        {
            try
            {
                // Name is the selected device's, or null when none is selected.
                clsConexao.NomeDispositivo = ((PeerData)objIphoneThread).Name;

                // Setting Processando first disables the controls and blocks FormClosing until the
                // status changes again.
                StatusImportacao = eStatus.Processando;
                IncrementarPB("Iniciando procedimento de sincronização...");

                #region Caminhos de arquivos

                // Both temporary paths sit beside the executable and are deleted at the start of
                // every sync, so a run never mixes files from an earlier one.
                string CaminhoZip = Application.StartupPath + "/iFinance.zip";
                string CaminhoPastaExtraida = Application.StartupPath + "/iFinance";
                #endregion

                #region Verifica/Deleta Arquivo Zip e Pasta
                IncrementarPB("Verificando e apagando arquivos temporários de importação...");

                if (File.Exists(CaminhoZip))
                {
                    File.Delete(CaminhoZip);
                }

                if (Directory.Exists(CaminhoPastaExtraida))
                {
                    Directory.Delete(CaminhoPastaExtraida, true);
                }
                #endregion

                #region Cria Pasta
                Directory.CreateDirectory(CaminhoPastaExtraida);
                #endregion

                #region Endereços de Download e Envio

                IncrementarPB("Conectando ao dispositivo...");

                string URLDownload = "http://" + ((PeerData)objIphoneThread).Address + ":" + ((PeerData)objIphoneThread).Port + "/files/iFinanceSync.zip";
                string urlUpload = "http://" + ((PeerData)objIphoneThread).Address + ":" + ((PeerData)objIphoneThread).Port + "/files";

                #endregion

                #region Download do Arquivo de Sincronização

                clsUtil.DownloadArquivo(URLDownload, CaminhoZip);
                #endregion

                // The zip was deleted earlier, so its presence here means the download wrote it
                // during this run.
                if (File.Exists(CaminhoZip))
                {
                    #region Descompactar Arquivo

                    IncrementarPB("Descompactando arquivo de exportação do iFinance...");
                    // Extracts into the freshly created folder, which should contain
                    // iFinance.sqlite for the import path set below.
                    clsUtil.UnZipFiles(CaminhoZip, CaminhoPastaExtraida, true);
                    #endregion

                    #region Realiza a Importação do arquivo

                    CaminhoLite = Application.StartupPath + "/iFinance/iFinance.sqlite";

                    IncrementarPB("Iniciando importação do arquivo do iFinance...");

                    // Read through the Invoke helper, because the combo belongs to the UI thread.
                    clsCorrentista objCorrentista = GetCorrentista();

                    // The date range comes from the pickers and the correntista id defaults to 0
                    // when none is selected. The form itself is passed as the last UI argument
                    // before the user name.
                    Gerenciador.Importar(CaminhoLite, Caminho, dtpInicio.Value, dtpFim.Value, this, Usuario, (objCorrentista != null ? objCorrentista.IdCorrentista : 0));
                    #endregion

                    #region Apaga Arquivo e Realiza a Criação do Arquivo de Exportação.

                    IncrementarPB("Apagando arquivo importado...");
                    // The downloaded zip is removed so ZipFiles can write the new archive to the
                    // same path.
                    File.Delete(CaminhoZip);

                    IncrementarPB("Compactando novos arquivos...");
                    // Rezips the whole extracted folder after the import, so the uploaded archive
                    // carries the database as the importer left it.
                    clsUtil.ZipFiles(CaminhoPastaExtraida + "/", CaminhoZip, "");
                    #endregion
 
                    #region Envio dos dados para o Servidor
                    IncrementarPB("Enviando novo arquivo ao dispositivo...");
                    // Posts the new zip to the device's /files address under the form field name
                    // "newfile".
                    clsUtil.UploadArquivo(null, urlUpload, CaminhoZip, "newfile");
                    #endregion

                    IncrementarPB("Sincronização concluída com sucesso!");
                    MessageBox.Show("Sincronização concluída com sucesso!", "Sucesso", MessageBoxButtons.OK, MessageBoxIcon.Information);

                    // Leaving Processando before Sair matters, because FormClosing cancels the
                    // close while the status is still Processando.
                    StatusImportacao = eStatus.Sucesso;
                                  
                    Sair();
                }
                else
                {
                    // Reached when the download produced no file; the message repeats the address
                    // so the user can test it in a browser.
                    MessageBox.Show("Ocorreu um erro desconhecido ao obter o arquivo de sincronização do iFinance. Verifique se o IP \"http://" + ((PeerData)objIphoneThread).Address + ":" + ((PeerData)objIphoneThread).Port + "\" está acessível através do seu navegador de Internet.", "Erro", MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
                    StatusImportacao = eStatus.Erro;
                }
            }
            catch (Exception ex)
            {
                StatusImportacao = eStatus.Erro;
                MessageBox.Show(ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        #region Interfaces
        /// <summary>
        /// Shorthand that always advances the progress bar by one step and shows the message.
        /// </summary>
        public void IncrementarPB(string Mensagem)
        {
            IncrementarPB(Mensagem, true);
        }

        private delegate void SairCallBack();
        /// <summary>
        /// Marshals Close onto the UI thread when called from the sync thread. Invoke blocks until
        /// the form has handled the call.
        /// </summary>
        public void Sair()
        {
            if (this.InvokeRequired)
            {
                SairCallBack d = new SairCallBack(Sair);
                this.Invoke(d, new object[] { });
            }
            else
            {
                Close();
            }
        }

        private delegate clsCorrentista CorrentistaCallBack();
        /// <summary>
        /// Returns the combo's selected correntista, or null when nothing is selected. From another
        /// thread it runs itself through Invoke and casts the value Invoke returns.
        /// </summary>
        public clsCorrentista GetCorrentista()
        {
            if (cboCorrentista.InvokeRequired)
            {
                CorrentistaCallBack d = new CorrentistaCallBack(GetCorrentista);
                return (clsCorrentista)this.Invoke(d, new object[] { });
            }
            else
            {
                return (clsCorrentista)cboCorrentista.SelectedItem;
            }
        }

        private delegate void IncrementarPBCallBack(string Mensagem, bool Incrementar);
        /// <summary>
        /// Shows the message and, when asked, advances the bar one step. From a worker thread it
        /// re-enters itself on the UI thread with the same two arguments.
        /// </summary>
        public void IncrementarPB(string Mensagem, bool Incrementar)
        {
            if (pbImportacao.InvokeRequired)
            {
                IncrementarPBCallBack d = new IncrementarPBCallBack(IncrementarPB);
                this.Invoke(d, new object[] { Mensagem, Incrementar });
            }
            else
            {
                if (Incrementar)
                {
                    // The bar stops at Maximum, which is 32 in the designer, so extra steps only
                    // change the label and never set Value past Maximum.
                    if (pbImportacao.Value < pbImportacao.Maximum)
                    {
                        pbImportacao.Value += 1;
                    }
                }

                lblAcaoAtual.Text = Mensagem;
            }
        }

        private delegate void HabilitarComponentesCallBack();
        /// <summary>
        /// Enables every input while no sync is Processando and disables them all during one. The
        /// correntista combo is not among the controls it toggles.
        /// </summary>
        public void HabilitarComponentes()
        {
            if (txtIP.InvokeRequired || txtPorta.InvokeRequired || lbDispositivos.InvokeRequired || btnSair.InvokeRequired || btnSincronizar.InvokeRequired || dtpFim.InvokeRequired || dtpInicio.InvokeRequired)
            {
                HabilitarComponentesCallBack d = new HabilitarComponentesCallBack(HabilitarComponentes);
                this.Invoke(d, new object[] { });
            }
            else
            {
                lbDispositivos.Enabled = (StatusImportacao != eStatus.Processando);
                btnSair.Enabled = (StatusImportacao != eStatus.Processando);
                btnSincronizar.Enabled = (StatusImportacao != eStatus.Processando);
                dtpFim.Enabled = (StatusImportacao != eStatus.Processando);
                dtpInicio.Enabled = (StatusImportacao != eStatus.Processando);
                txtIP.Enabled = (StatusImportacao != eStatus.Processando);
                txtPorta.Enabled = (StatusImportacao != eStatus.Processando);
            }
        }
        #endregion

        /// <summary>
        /// Forces a garbage collection before Close; closing still goes through FormClosing, which
        /// can cancel it.
        /// </summary>
        private void btnSair_Click(object sender, EventArgs e)
        {
            GC.Collect();
            Close();
        }

        private void frmPrincipal_FormClosing(object sender, FormClosingEventArgs e)
        {
            // As with the Sair button, which is disabled meanwhile, the window stays open while the
            // sync thread still needs it.
            if (StatusImportacao == eStatus.Processando)
            {
                e.Cancel = true;
                return;
            }

            // Past the Processando guard, the Bonjour helper created in frmPrincipal_Load is
            // disposed.
            _objBonjour.Dispose();

            // A request that never started processing is recorded as Sucesso when the window
            // closes.
            if(StatusImportacao == eStatus.Aguardando)
            {
                StatusImportacao = eStatus.Sucesso;
            }


            GC.Collect();
        }

        #region Variáveis
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Created with the form and shared by Browse, Resolve and QueryRecord. Browser and
        /// resolver hold the running operations so they can be stopped.
        /// </summary>
        Bonjour.DNSSDService _objBJDnsService = new Bonjour.DNSSDServiceClass();

        Bonjour.DNSSDService _objBJDnsBrowser = null;
        /// <summary>
        /// Holds one lookup at a time: first the Resolve, then the QueryRecord. Each callback stops
        /// it and sets it to null before issuing the next lookup.
        /// </summary>
        Bonjour.DNSSDService _objBJDnsResolver = null;

        clsBonJour _objBonjour;
        Bonjour.DNSSDEventManager _objGerenciadorEventos;
        /// <summary>
        /// This PC's own Bonjour name with "pc_" in front, set on registration and used to hide
        /// this PC from the device list.
        /// </summary>
        string _nomeDispositivo;
        /// <summary>
        /// The list entry whose address is being resolved. Both resolve callbacks write into this
        /// same object, so the port and IP land on the entry shown in the list.
        /// </summary>
        PeerData _objDadosDispositivo;
        clsCliente objCliente;
        #endregion

        #region Events
        /// <summary>
        /// Joins the Bonjour events to this form's handlers and announces this PC, whose
        /// registration callback (RegistrarServico) then starts browsing for devices.
        /// </summary>
        private void frmPrincipal_Load(object sender, EventArgs e)
        {
            _objGerenciadorEventos = new Bonjour.DNSSDEventManager();
            _objGerenciadorEventos.ServiceRegistered += new Bonjour._IDNSSDEvents_ServiceRegisteredEventHandler(this.RegistrarServico);
            _objGerenciadorEventos.ServiceFound += new Bonjour._IDNSSDEvents_ServiceFoundEventHandler(this.DispositivoConectado);
            _objGerenciadorEventos.ServiceLost += new Bonjour._IDNSSDEvents_ServiceLostEventHandler(this.DispositivoDesconectado);
            _objGerenciadorEventos.ServiceResolved += new Bonjour._IDNSSDEvents_ServiceResolvedEventHandler(this.ResolverDispositivo);
            _objGerenciadorEventos.QueryRecordAnswered += new Bonjour._IDNSSDEvents_QueryRecordAnsweredEventHandler(this.DispositivoResolvido);
            _objGerenciadorEventos.OperationFailed += new Bonjour._IDNSSDEvents_OperationFailedEventHandler(this.OperacaoFalhou);

            // The event handlers are attached before clsBonJour is created, so the registration
            // callback cannot fire before RegistrarServico is listening.
            _objBonjour = new clsBonJour(_objGerenciadorEventos);
        }

        /// <summary>
        /// Runs once this PC's service is registered, and only then starts browsing. Devices
        /// therefore appear only after a successful registration.
        /// </summary>
        public void RegistrarServico(Bonjour.DNSSDService service, Bonjour.DNSSDFlags flags, string name, string regType, string domain)
        {
            _nomeDispositivo = "pc_" + name;
            try
            {
                // Browses for "_iFinanceWebSync._tcp" services on every interface and, with a null
                // domain, in the default domains. Results arrive as ServiceFound and ServiceLost
                // events.
                _objBJDnsBrowser = _objBJDnsService.Browse
                    (0,                             //Flags
                    0,                              //InterfaceIndex
                   "_iFinanceWebSync._tcp",
                    null,                           //Domain
                    _objGerenciadorEventos
                    );
            }
            catch
            {
                MessageBox.Show("Browse Failed", "Error");
                // A failed browse shows a message and ends the whole application, since no device
                // could ever be listed.
                Application.Exit();
            }
        }

        /// <summary>
        /// Adds a discovered service to the list unless it is this PC's own name or any name
        /// starting with "PC_" in any case. For example, "pc_Office" is skipped while "Phone" is
        /// listed. The address stays null until the entry is selected and resolved.
        /// </summary>
        public void DispositivoConectado(Bonjour.DNSSDService sref, Bonjour.DNSSDFlags flags,
          uint ifIndex, String serviceName, String regType, String domain)
        {
            //verifica se o nome do dispositivo é diferente do nome do PC e se não é um desktop
            if (serviceName.ToUpper() != _nomeDispositivo.ToUpper() && serviceName.ToUpper().Substring(0, 3) != "PC_")
            {
                //Inclui o dispositivo conectado na lista
                PeerData peer = new PeerData();
                peer.InterfaceIndex = ifIndex;
                peer.Name = serviceName;
                peer.Type = regType;
                peer.Domain = domain;
                peer.Address = null;
                lbDispositivos.Items.Add(peer);
            }
        }

        /// <summary>
        /// The temporary PeerData only needs the right Name, because ListBox removal finds the
        /// entry through PeerData.Equals.
        /// </summary>
        public void DispositivoDesconectado(Bonjour.DNSSDService sref, Bonjour.DNSSDFlags flags, uint ifIndex,
        String serviceName, String regType, String domain)
        {
            //Remove o Dispositivo que foi desconectado da lista
            PeerData peer = new PeerData();
            peer.InterfaceIndex = ifIndex;
            peer.Name = serviceName;
            peer.Type = regType;
            peer.Domain = domain;
            peer.Address = null;
            lbDispositivos.Items.Remove(peer);
        }

        /// <summary>
        /// Resolve callback: stops the resolve, stores the port on the selected peer, then asks for
        /// the host's IPv4 A record. That answer arrives in DispositivoResolvido.
        /// </summary>
        public void ResolverDispositivo(Bonjour.DNSSDService sref, Bonjour.DNSSDFlags flags, uint ifIndex, String fullName,
            String hostName, ushort port, Bonjour.TXTRecord txtRecord)
        {
            _objBJDnsResolver.Stop();
            _objBJDnsResolver = null;

            // The port is written onto the peer the resolve began for.
            PeerData peer = _objDadosDispositivo;

            //obtem o IP do dispositivo
            peer.Port = port;

            try
            {
                // QueryRecord on the same interface, for the hostName returned by the resolve,
                // asks for the Internet-class A record.
                _objBJDnsResolver = _objBJDnsService.QueryRecord
                (0,                     //Flags
                    ifIndex,            //InterfaceIndex
                    hostName,           //FullName
                    Bonjour.DNSSDRRType.kDNSSDType_A,
                    Bonjour.DNSSDRRClass.kDNSSDClass_IN,
                    _objGerenciadorEventos                 //EventManager
                );

            }
            catch
            {
                MessageBox.Show("QueryRecord Failed", "Error");
            }
        }

        /// <summary>
        /// A-record callback: stops the query, turns rdata into an IPv4 address, and fills the IP
        /// and port boxes so Sincronizar can use them.
        /// </summary>
        public void DispositivoResolvido
            (Bonjour.DNSSDService service, Bonjour.DNSSDFlags flags, uint ifIndex, String fullName, Bonjour.DNSSDRRType rrtype,
                Bonjour.DNSSDRRClass rrclass, Object rdata, uint ttl)
        {
            try
            {
                _objBJDnsResolver.Stop();
                _objBJDnsResolver = null;

                // Like ResolverDispositivo, this targets the peer the resolve began for.
                PeerData peer = _objDadosDispositivo;

                // rdata holds the four address bytes in network order. On a little-endian machine,
                // bytes 192,168,0,5 read as 0x0500A8C0, and IPAddress(long) maps that value back
                // to 192.168.0.5.
                System.UInt32 ipBytes = BitConverter.ToUInt32((System.Byte[])rdata, 0);
                System.Net.IPAddress addr = new System.Net.IPAddress(ipBytes);
                peer.Address = addr;

                if (peer.Address != null)
                {
                    // Writing the boxes here means a resolved selection overwrites anything the
                    // user typed by hand.
                    txtIP.Text = peer.Address.ToString();
                    txtPorta.Text = peer.Port.ToString();
                }
                else
                {
                    throw new Exception("Não foi possível recuperar automaticamente o IP e Porta do dispositivo. Aguarde uns instantes e tente selecioná-lo novamente.");
                }
            }
            catch (Exception ex)
            {
                MessageBox.Show("Ocorreu um erro ao resolver dispositivo: " + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
            }
        }

        // Called just in case an operation failed, like QueryRecord, etc
        public void OperacaoFalhou(Bonjour.DNSSDService service, Bonjour.DNSSDError error)
        {
            // Bonjour reports failures of any running operation here only as a message with the
            // error code; the stored browser and resolver handles are left as they are.
            MessageBox.Show("Operation returned an error code " + error, "Error");
        }

        /// <summary>
        /// Opens a TCP socket to the selected peer's resolved address and port and wraps it in a
        /// clsCliente. The peer's Address must already be set by DispositivoResolvido, and Connect
        /// throws if the device is unreachable.
        /// </summary>
        private void Conectar()
        {
            //***********Create socket and connect to the client*************
            System.Net.IPAddress IP = _objDadosDispositivo.Address;
            System.Net.IPEndPoint IPEnd = new System.Net.IPEndPoint(IP, _objDadosDispositivo.Port);
            System.Net.Sockets.Socket newsock = new System.Net.Sockets.Socket(
                System.Net.Sockets.AddressFamily.InterNetwork,
                System.Net.Sockets.SocketType.Stream,
                System.Net.Sockets.ProtocolType.IP);

            newsock.Connect(IPEnd);
            objCliente = new clsCliente(newsock);
        }
        #endregion

        /// <summary>
        /// Selecting an entry starts the chain Resolve, then ResolverDispositivo, then QueryRecord,
        /// then DispositivoResolvido, which ends with the IP and port boxes filled. A cleared
        /// selection does nothing.
        /// </summary>
        private void lbDispositivos_SelectedIndexChanged(object sender, EventArgs e)
        {
            if (lbDispositivos.SelectedItem != null)
            {
                _objDadosDispositivo = (PeerData)lbDispositivos.SelectedItem;

                try
                {
                    // A lookup still running for the previous selection is dropped.
                    if (_objBJDnsResolver != null) _objBJDnsResolver.Stop();
                    // Resolve needs the interface, name, type and domain stored when the service
                    // was found. Its answer arrives through the shared event manager.
                    _objBJDnsResolver = _objBJDnsService.Resolve
                    (0,
                        _objDadosDispositivo.InterfaceIndex, //interfaceIndex
                        _objDadosDispositivo.Name,                   //Name
                        _objDadosDispositivo.Type,                   //regType
                        _objDadosDispositivo.Domain,                 //Domain
                        _objGerenciadorEventos);                     //EventManager
                }
                catch (Exception ex)
                {
                    MessageBox.Show("Erro ao obter informações sobre o dispositivo.\n\n" + ex.Message, "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error);
                }

            }
        }
    }
}
