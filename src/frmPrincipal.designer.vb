Partial Class frmPrincipal
    Inherits System.Windows.Forms.Form

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrincipal))
        Me.timerEnvio = New System.Windows.Forms.Timer(Me.components)
        Me.btnConsultar = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.tbNfceTransmitidas = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.btnCancelarNFCe = New System.Windows.Forms.Button()
        Me.btnReimprimir = New System.Windows.Forms.Button()
        Me.dgvNfceTransmitidas = New System.Windows.Forms.DataGridView()
        Me.idnfce = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.numnfce = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.serie = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.data = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.valor = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chave = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.protocolo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tbNfcePendentes = New System.Windows.Forms.TabPage()
        Me.ckSelecionarTodosPendentes = New System.Windows.Forms.CheckBox()
        Me.dgvNfcePendentes = New System.Windows.Forms.DataGridView()
        Me.selecionar = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.id = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.udata_entrega = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tipo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Informacoes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.cnpj = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnEnviarNFce = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnreimpcan = New System.Windows.Forms.Button()
        Me.dgvCanceladas = New System.Windows.Forms.DataGridView()
        Me.numnfcecanc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.serieNfceCanc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chaveCanc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.protocoloCanc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dataCanc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.valorCanc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.motivocanc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.cbxCnpj = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.dgvInutilizacoes = New System.Windows.Forms.DataGridView()
        Me.idNfceInutilizacao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nroInicio = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nroFinal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.protocoloInutilizacao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dataInutilizacao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnInutilizar = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.txtNroInicio = New System.Windows.Forms.TextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.txtNroFinal = New System.Windows.Forms.TextBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnCorrigir = New System.Windows.Forms.Button()
        Me.ckSelecionaTodos = New System.Windows.Forms.CheckBox()
        Me.btnAtualizarLista = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.dgvContingencia = New System.Windows.Forms.DataGridView()
        Me.idNfceCont = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSelecionarContingencia = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.status = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.nroNfceCont = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.serieCont = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.dataCont = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.valorCont = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.chaveCont = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colInformacoesContingencia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.DataGridPafECF = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IdEcfImprimir = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.IdEstoqueMensal = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.ArquivoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConfiguraçãoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportarXmlsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConferênciaXMLToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NúmeroAusenteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContadorNFCEToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GerarChaveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cbrelatorioXML = New System.Windows.Forms.ToolStripMenuItem()
        Me.AnexosTrocaCNPJToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SairToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.txtDataInicio = New System.Windows.Forms.TextBox()
        Me.txtDataFinal = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnPesquisar = New System.Windows.Forms.Button()
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.lblTipoemissao = New System.Windows.Forms.Label()
        Me.TimerPafEcf = New System.Windows.Forms.Timer(Me.components)
        Me.btnRemover = New System.Windows.Forms.Button()
        Me.TabControl1.SuspendLayout()
        Me.tbNfceTransmitidas.SuspendLayout()
        CType(Me.dgvNfceTransmitidas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tbNfcePendentes.SuspendLayout()
        CType(Me.dgvNfcePendentes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        CType(Me.dgvCanceladas, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        CType(Me.dgvInutilizacoes, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.dgvContingencia, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        CType(Me.DataGridPafECF, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'timerEnvio
        '
        Me.timerEnvio.Interval = 3000
        '
        'btnConsultar
        '
        Me.btnConsultar.BackColor = System.Drawing.Color.LightSteelBlue
        Me.btnConsultar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnConsultar.Location = New System.Drawing.Point(14, 541)
        Me.btnConsultar.Name = "btnConsultar"
        Me.btnConsultar.Size = New System.Drawing.Size(163, 40)
        Me.btnConsultar.TabIndex = 0
        Me.btnConsultar.Text = "Consultar Status Serviço"
        Me.btnConsultar.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.tbNfceTransmitidas)
        Me.TabControl1.Controls.Add(Me.tbNfcePendentes)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(14, 94)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(838, 422)
        Me.TabControl1.TabIndex = 4
        '
        'tbNfceTransmitidas
        '
        Me.tbNfceTransmitidas.Controls.Add(Me.Button1)
        Me.tbNfceTransmitidas.Controls.Add(Me.btnCancelarNFCe)
        Me.tbNfceTransmitidas.Controls.Add(Me.btnReimprimir)
        Me.tbNfceTransmitidas.Controls.Add(Me.dgvNfceTransmitidas)
        Me.tbNfceTransmitidas.Location = New System.Drawing.Point(4, 22)
        Me.tbNfceTransmitidas.Name = "tbNfceTransmitidas"
        Me.tbNfceTransmitidas.Padding = New System.Windows.Forms.Padding(3)
        Me.tbNfceTransmitidas.Size = New System.Drawing.Size(830, 396)
        Me.tbNfceTransmitidas.TabIndex = 0
        Me.tbNfceTransmitidas.Text = "NFc-e Transmitidas"
        Me.tbNfceTransmitidas.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.CornflowerBlue
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.White
        Me.Button1.Location = New System.Drawing.Point(342, 350)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(150, 40)
        Me.Button1.TabIndex = 7
        Me.Button1.Text = "Enviar NFCe Email"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'btnCancelarNFCe
        '
        Me.btnCancelarNFCe.BackColor = System.Drawing.Color.LightCoral
        Me.btnCancelarNFCe.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCancelarNFCe.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCancelarNFCe.ForeColor = System.Drawing.Color.White
        Me.btnCancelarNFCe.Location = New System.Drawing.Point(500, 350)
        Me.btnCancelarNFCe.Name = "btnCancelarNFCe"
        Me.btnCancelarNFCe.Size = New System.Drawing.Size(150, 40)
        Me.btnCancelarNFCe.TabIndex = 6
        Me.btnCancelarNFCe.Text = "Cancelar NFce"
        Me.btnCancelarNFCe.UseVisualStyleBackColor = False
        '
        'btnReimprimir
        '
        Me.btnReimprimir.BackColor = System.Drawing.Color.MediumSeaGreen
        Me.btnReimprimir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnReimprimir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnReimprimir.ForeColor = System.Drawing.Color.White
        Me.btnReimprimir.Location = New System.Drawing.Point(658, 350)
        Me.btnReimprimir.Name = "btnReimprimir"
        Me.btnReimprimir.Size = New System.Drawing.Size(150, 40)
        Me.btnReimprimir.TabIndex = 5
        Me.btnReimprimir.Text = "Reimprimir DANF"
        Me.btnReimprimir.UseVisualStyleBackColor = False
        '
        'dgvNfceTransmitidas
        '
        Me.dgvNfceTransmitidas.AllowUserToAddRows = False
        Me.dgvNfceTransmitidas.AllowUserToDeleteRows = False
        Me.dgvNfceTransmitidas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNfceTransmitidas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.idnfce, Me.numnfce, Me.serie, Me.data, Me.valor, Me.chave, Me.protocolo})
        Me.dgvNfceTransmitidas.Location = New System.Drawing.Point(25, 43)
        Me.dgvNfceTransmitidas.Name = "dgvNfceTransmitidas"
        Me.dgvNfceTransmitidas.ReadOnly = True
        Me.dgvNfceTransmitidas.RowHeadersVisible = False
        Me.dgvNfceTransmitidas.RowTemplate.Height = 30
        Me.dgvNfceTransmitidas.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvNfceTransmitidas.Size = New System.Drawing.Size(781, 301)
        Me.dgvNfceTransmitidas.TabIndex = 0
        '
        'idnfce
        '
        Me.idnfce.HeaderText = "idnfce"
        Me.idnfce.Name = "idnfce"
        Me.idnfce.ReadOnly = True
        Me.idnfce.Visible = False
        '
        'numnfce
        '
        Me.numnfce.HeaderText = "Nro"
        Me.numnfce.Name = "numnfce"
        Me.numnfce.ReadOnly = True
        '
        'serie
        '
        Me.serie.HeaderText = "serie"
        Me.serie.Name = "serie"
        Me.serie.ReadOnly = True
        Me.serie.Width = 60
        '
        'data
        '
        Me.data.HeaderText = "data"
        Me.data.Name = "data"
        Me.data.ReadOnly = True
        Me.data.Width = 120
        '
        'valor
        '
        Me.valor.HeaderText = "valor"
        Me.valor.Name = "valor"
        Me.valor.ReadOnly = True
        '
        'chave
        '
        Me.chave.HeaderText = "chave"
        Me.chave.Name = "chave"
        Me.chave.ReadOnly = True
        Me.chave.Width = 280
        '
        'protocolo
        '
        Me.protocolo.HeaderText = "protocolo"
        Me.protocolo.Name = "protocolo"
        Me.protocolo.ReadOnly = True
        Me.protocolo.Width = 200
        '
        'tbNfcePendentes
        '
        Me.tbNfcePendentes.Controls.Add(Me.btnRemover)
        Me.tbNfcePendentes.Controls.Add(Me.ckSelecionarTodosPendentes)
        Me.tbNfcePendentes.Controls.Add(Me.dgvNfcePendentes)
        Me.tbNfcePendentes.Controls.Add(Me.btnEnviarNFce)
        Me.tbNfcePendentes.Location = New System.Drawing.Point(4, 22)
        Me.tbNfcePendentes.Name = "tbNfcePendentes"
        Me.tbNfcePendentes.Padding = New System.Windows.Forms.Padding(3)
        Me.tbNfcePendentes.Size = New System.Drawing.Size(830, 396)
        Me.tbNfcePendentes.TabIndex = 1
        Me.tbNfcePendentes.Text = "NFC-e Pendentes"
        Me.tbNfcePendentes.UseVisualStyleBackColor = True
        '
        'ckSelecionarTodosPendentes
        '
        Me.ckSelecionarTodosPendentes.AutoSize = True
        Me.ckSelecionarTodosPendentes.Location = New System.Drawing.Point(25, 338)
        Me.ckSelecionarTodosPendentes.Name = "ckSelecionarTodosPendentes"
        Me.ckSelecionarTodosPendentes.Size = New System.Drawing.Size(105, 17)
        Me.ckSelecionarTodosPendentes.TabIndex = 9
        Me.ckSelecionarTodosPendentes.Text = "Selecionar todos"
        Me.ckSelecionarTodosPendentes.UseVisualStyleBackColor = True
        '
        'dgvNfcePendentes
        '
        Me.dgvNfcePendentes.AllowUserToAddRows = False
        Me.dgvNfcePendentes.AllowUserToDeleteRows = False
        Me.dgvNfcePendentes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNfcePendentes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.selecionar, Me.DataGridViewTextBoxColumn1, Me.id, Me.udata_entrega, Me.tipo, Me.nro, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.Informacoes, Me.cnpj})
        Me.dgvNfcePendentes.Location = New System.Drawing.Point(25, 17)
        Me.dgvNfcePendentes.Name = "dgvNfcePendentes"
        Me.dgvNfcePendentes.RowHeadersVisible = False
        Me.dgvNfcePendentes.RowTemplate.Height = 30
        Me.dgvNfcePendentes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvNfcePendentes.Size = New System.Drawing.Size(781, 301)
        Me.dgvNfcePendentes.TabIndex = 3
        '
        'selecionar
        '
        Me.selecionar.HeaderText = ""
        Me.selecionar.Name = "selecionar"
        Me.selecionar.Resizable = System.Windows.Forms.DataGridViewTriState.[False]
        Me.selecionar.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.selecionar.TrueValue = "1"
        Me.selecionar.Width = 50
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Controle"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'id
        '
        Me.id.HeaderText = "id"
        Me.id.Name = "id"
        Me.id.Visible = False
        '
        'udata_entrega
        '
        Me.udata_entrega.HeaderText = "udata_entrega"
        Me.udata_entrega.Name = "udata_entrega"
        Me.udata_entrega.Visible = False
        '
        'tipo
        '
        Me.tipo.HeaderText = "Tipo"
        Me.tipo.Name = "tipo"
        Me.tipo.Width = 150
        '
        'nro
        '
        Me.nro.HeaderText = "NRO"
        Me.nro.Name = "nro"
        Me.nro.Width = 125
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.HeaderText = "data"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.Width = 120
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.HeaderText = "valor"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        '
        'Informacoes
        '
        Me.Informacoes.HeaderText = "Informacoes"
        Me.Informacoes.Name = "Informacoes"
        Me.Informacoes.Width = 225
        '
        'cnpj
        '
        Me.cnpj.HeaderText = "Cnpj"
        Me.cnpj.Name = "cnpj"
        '
        'btnEnviarNFce
        '
        Me.btnEnviarNFce.Location = New System.Drawing.Point(629, 338)
        Me.btnEnviarNFce.Name = "btnEnviarNFce"
        Me.btnEnviarNFce.Size = New System.Drawing.Size(177, 43)
        Me.btnEnviarNFce.TabIndex = 2
        Me.btnEnviarNFce.Text = "Enviar NFCe"
        Me.btnEnviarNFce.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnreimpcan)
        Me.TabPage3.Controls.Add(Me.dgvCanceladas)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(830, 396)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "NFC e Canceladas"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'btnreimpcan
        '
        Me.btnreimpcan.BackColor = System.Drawing.Color.MediumSeaGreen
        Me.btnreimpcan.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnreimpcan.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnreimpcan.ForeColor = System.Drawing.Color.White
        Me.btnreimpcan.Location = New System.Drawing.Point(651, 341)
        Me.btnreimpcan.Name = "btnreimpcan"
        Me.btnreimpcan.Size = New System.Drawing.Size(150, 40)
        Me.btnreimpcan.TabIndex = 6
        Me.btnreimpcan.Text = "Reimprimir Cancelamento"
        Me.btnreimpcan.UseVisualStyleBackColor = False
        '
        'dgvCanceladas
        '
        Me.dgvCanceladas.AllowUserToAddRows = False
        Me.dgvCanceladas.AllowUserToDeleteRows = False
        Me.dgvCanceladas.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvCanceladas.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.numnfcecanc, Me.serieNfceCanc, Me.chaveCanc, Me.protocoloCanc, Me.dataCanc, Me.valorCanc, Me.motivocanc})
        Me.dgvCanceladas.Location = New System.Drawing.Point(30, 44)
        Me.dgvCanceladas.Name = "dgvCanceladas"
        Me.dgvCanceladas.ReadOnly = True
        Me.dgvCanceladas.RowHeadersVisible = False
        Me.dgvCanceladas.Size = New System.Drawing.Size(771, 272)
        Me.dgvCanceladas.TabIndex = 2
        '
        'numnfcecanc
        '
        Me.numnfcecanc.HeaderText = "Nro Nfce"
        Me.numnfcecanc.Name = "numnfcecanc"
        Me.numnfcecanc.ReadOnly = True
        Me.numnfcecanc.Width = 70
        '
        'serieNfceCanc
        '
        Me.serieNfceCanc.HeaderText = "Serie"
        Me.serieNfceCanc.Name = "serieNfceCanc"
        Me.serieNfceCanc.ReadOnly = True
        Me.serieNfceCanc.Width = 50
        '
        'chaveCanc
        '
        Me.chaveCanc.HeaderText = "Chave"
        Me.chaveCanc.Name = "chaveCanc"
        Me.chaveCanc.ReadOnly = True
        Me.chaveCanc.Width = 250
        '
        'protocoloCanc
        '
        Me.protocoloCanc.HeaderText = "Protocolo"
        Me.protocoloCanc.Name = "protocoloCanc"
        Me.protocoloCanc.ReadOnly = True
        '
        'dataCanc
        '
        Me.dataCanc.HeaderText = "Data"
        Me.dataCanc.Name = "dataCanc"
        Me.dataCanc.ReadOnly = True
        '
        'valorCanc
        '
        Me.valorCanc.HeaderText = "Valor"
        Me.valorCanc.Name = "valorCanc"
        Me.valorCanc.ReadOnly = True
        Me.valorCanc.Width = 70
        '
        'motivocanc
        '
        Me.motivocanc.HeaderText = "Motivo"
        Me.motivocanc.Name = "motivocanc"
        Me.motivocanc.ReadOnly = True
        Me.motivocanc.Width = 200
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.cbxCnpj)
        Me.TabPage1.Controls.Add(Me.Label10)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.dgvInutilizacoes)
        Me.TabPage1.Controls.Add(Me.btnInutilizar)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.txtNroInicio)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.txtNroFinal)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(830, 396)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "Inutilização"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'cbxCnpj
        '
        Me.cbxCnpj.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.cbxCnpj.FormattingEnabled = True
        Me.cbxCnpj.Location = New System.Drawing.Point(408, 100)
        Me.cbxCnpj.Name = "cbxCnpj"
        Me.cbxCnpj.Size = New System.Drawing.Size(170, 28)
        Me.cbxCnpj.TabIndex = 20
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(405, 80)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(28, 13)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Cnpj"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(34, 140)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(130, 13)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Faixa de notas inutilizadas"
        '
        'dgvInutilizacoes
        '
        Me.dgvInutilizacoes.AllowUserToAddRows = False
        Me.dgvInutilizacoes.AllowUserToDeleteRows = False
        Me.dgvInutilizacoes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvInutilizacoes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.idNfceInutilizacao, Me.nroInicio, Me.nroFinal, Me.protocoloInutilizacao, Me.dataInutilizacao})
        Me.dgvInutilizacoes.Location = New System.Drawing.Point(35, 160)
        Me.dgvInutilizacoes.Name = "dgvInutilizacoes"
        Me.dgvInutilizacoes.ReadOnly = True
        Me.dgvInutilizacoes.RowHeadersVisible = False
        Me.dgvInutilizacoes.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvInutilizacoes.Size = New System.Drawing.Size(543, 157)
        Me.dgvInutilizacoes.TabIndex = 16
        '
        'idNfceInutilizacao
        '
        Me.idNfceInutilizacao.HeaderText = "id"
        Me.idNfceInutilizacao.Name = "idNfceInutilizacao"
        Me.idNfceInutilizacao.ReadOnly = True
        Me.idNfceInutilizacao.Width = 70
        '
        'nroInicio
        '
        Me.nroInicio.HeaderText = "Nro Inicio"
        Me.nroInicio.Name = "nroInicio"
        Me.nroInicio.ReadOnly = True
        '
        'nroFinal
        '
        Me.nroFinal.HeaderText = "Nro Final"
        Me.nroFinal.Name = "nroFinal"
        Me.nroFinal.ReadOnly = True
        '
        'protocoloInutilizacao
        '
        Me.protocoloInutilizacao.HeaderText = "Protocolo"
        Me.protocoloInutilizacao.Name = "protocoloInutilizacao"
        Me.protocoloInutilizacao.ReadOnly = True
        Me.protocoloInutilizacao.Width = 130
        '
        'dataInutilizacao
        '
        Me.dataInutilizacao.HeaderText = "Data"
        Me.dataInutilizacao.Name = "dataInutilizacao"
        Me.dataInutilizacao.ReadOnly = True
        Me.dataInutilizacao.Width = 135
        '
        'btnInutilizar
        '
        Me.btnInutilizar.BackColor = System.Drawing.Color.LightCoral
        Me.btnInutilizar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnInutilizar.ForeColor = System.Drawing.Color.White
        Me.btnInutilizar.Location = New System.Drawing.Point(408, 332)
        Me.btnInutilizar.Name = "btnInutilizar"
        Me.btnInutilizar.Size = New System.Drawing.Size(170, 40)
        Me.btnInutilizar.TabIndex = 11
        Me.btnInutilizar.Text = "INUTILIZAR"
        Me.btnInutilizar.UseVisualStyleBackColor = False
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(31, 35)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(313, 18)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Informe a faixa de notas que deseja inutilizadar"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(221, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(70, 13)
        Me.Label3.TabIndex = 14
        Me.Label3.Text = "Nro nota final"
        '
        'txtNroInicio
        '
        Me.txtNroInicio.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNroInicio.Location = New System.Drawing.Point(35, 100)
        Me.txtNroInicio.Name = "txtNroInicio"
        Me.txtNroInicio.Size = New System.Drawing.Size(156, 26)
        Me.txtNroInicio.TabIndex = 11
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(34, 80)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(77, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Nro nota inicial"
        '
        'txtNroFinal
        '
        Me.txtNroFinal.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNroFinal.Location = New System.Drawing.Point(224, 100)
        Me.txtNroFinal.Name = "txtNroFinal"
        Me.txtNroFinal.Size = New System.Drawing.Size(156, 26)
        Me.txtNroFinal.TabIndex = 12
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnCorrigir)
        Me.TabPage2.Controls.Add(Me.ckSelecionaTodos)
        Me.TabPage2.Controls.Add(Me.btnAtualizarLista)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.dgvContingencia)
        Me.TabPage2.Controls.Add(Me.Label8)
        Me.TabPage2.Controls.Add(Me.Label7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(830, 396)
        Me.TabPage2.TabIndex = 4
        Me.TabPage2.Text = "Emissão em Contigencia"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnCorrigir
        '
        Me.btnCorrigir.BackColor = System.Drawing.SystemColors.Control
        Me.btnCorrigir.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.btnCorrigir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCorrigir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCorrigir.ForeColor = System.Drawing.Color.Black
        Me.btnCorrigir.Location = New System.Drawing.Point(523, 349)
        Me.btnCorrigir.Name = "btnCorrigir"
        Me.btnCorrigir.Size = New System.Drawing.Size(150, 40)
        Me.btnCorrigir.TabIndex = 10
        Me.btnCorrigir.Text = "Corrigir"
        Me.btnCorrigir.UseVisualStyleBackColor = False
        '
        'ckSelecionaTodos
        '
        Me.ckSelecionaTodos.AutoSize = True
        Me.ckSelecionaTodos.Location = New System.Drawing.Point(23, 353)
        Me.ckSelecionaTodos.Name = "ckSelecionaTodos"
        Me.ckSelecionaTodos.Size = New System.Drawing.Size(105, 17)
        Me.ckSelecionaTodos.TabIndex = 8
        Me.ckSelecionaTodos.Text = "Selecionar todos"
        Me.ckSelecionaTodos.UseVisualStyleBackColor = True
        '
        'btnAtualizarLista
        '
        Me.btnAtualizarLista.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnAtualizarLista.Location = New System.Drawing.Point(679, 350)
        Me.btnAtualizarLista.Name = "btnAtualizarLista"
        Me.btnAtualizarLista.Size = New System.Drawing.Size(129, 40)
        Me.btnAtualizarLista.TabIndex = 7
        Me.btnAtualizarLista.Text = "Atualizar Lista"
        Me.btnAtualizarLista.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(20, 58)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(331, 13)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "Nfces emitidas em contigencia, não transmitidas para o Web Service"
        '
        'dgvContingencia
        '
        Me.dgvContingencia.AllowUserToAddRows = False
        Me.dgvContingencia.AllowUserToDeleteRows = False
        Me.dgvContingencia.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvContingencia.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.idNfceCont, Me.colSelecionarContingencia, Me.status, Me.nroNfceCont, Me.serieCont, Me.dataCont, Me.valorCont, Me.chaveCont, Me.colInformacoesContingencia})
        Me.dgvContingencia.Location = New System.Drawing.Point(23, 74)
        Me.dgvContingencia.Name = "dgvContingencia"
        Me.dgvContingencia.RowHeadersVisible = False
        Me.dgvContingencia.Size = New System.Drawing.Size(785, 267)
        Me.dgvContingencia.TabIndex = 2
        '
        'idNfceCont
        '
        Me.idNfceCont.HeaderText = "idNfce"
        Me.idNfceCont.Name = "idNfceCont"
        Me.idNfceCont.ReadOnly = True
        Me.idNfceCont.Visible = False
        '
        'colSelecionarContingencia
        '
        Me.colSelecionarContingencia.FalseValue = "0"
        Me.colSelecionarContingencia.HeaderText = ""
        Me.colSelecionarContingencia.Name = "ck"
        Me.colSelecionarContingencia.TrueValue = "1"
        Me.colSelecionarContingencia.Width = 50
        '
        'status
        '
        Me.status.HeaderText = "Status"
        Me.status.Name = "status"
        Me.status.ReadOnly = True
        Me.status.Width = 150
        '
        'nroNfceCont
        '
        Me.nroNfceCont.HeaderText = "Nro"
        Me.nroNfceCont.Name = "nroNfceCont"
        Me.nroNfceCont.ReadOnly = True
        '
        'serieCont
        '
        Me.serieCont.HeaderText = "Serie"
        Me.serieCont.Name = "serieCont"
        Me.serieCont.ReadOnly = True
        '
        'dataCont
        '
        Me.dataCont.HeaderText = "Data"
        Me.dataCont.Name = "dataCont"
        Me.dataCont.ReadOnly = True
        Me.dataCont.Width = 130
        '
        'valorCont
        '
        Me.valorCont.HeaderText = "Valor"
        Me.valorCont.Name = "valorCont"
        Me.valorCont.ReadOnly = True
        Me.valorCont.Width = 110
        '
        'chaveCont
        '
        Me.chaveCont.HeaderText = "Chave"
        Me.chaveCont.Name = "chaveCont"
        Me.chaveCont.ReadOnly = True
        Me.chaveCont.Width = 340
        '
        'colInformacoesContingencia
        '
        Me.colInformacoesContingencia.HeaderText = "Informações"
        Me.colInformacoesContingencia.Name = "inf"
        Me.colInformacoesContingencia.ReadOnly = True
        Me.colInformacoesContingencia.Width = 300
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(20, 47)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(0, 13)
        Me.Label8.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(20, 21)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(781, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "As NFC-e's abaixo foram emitidas em contingencia devido a falhas de comunicação co" &
    "m o Web Service. A cada minuto em média o gerenciador tentará transmiti-las"
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.DataGridPafECF)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(830, 396)
        Me.TabPage4.TabIndex = 5
        Me.TabPage4.Text = "Paf-ECF"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'DataGridPafECF
        '
        Me.DataGridPafECF.AllowUserToAddRows = False
        Me.DataGridPafECF.AllowUserToDeleteRows = False
        Me.DataGridPafECF.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridPafECF.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn5, Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10, Me.IdEcfImprimir, Me.IdEstoqueMensal})
        Me.DataGridPafECF.Location = New System.Drawing.Point(12, 16)
        Me.DataGridPafECF.Name = "DataGridPafECF"
        Me.DataGridPafECF.ReadOnly = True
        Me.DataGridPafECF.RowHeadersVisible = False
        Me.DataGridPafECF.RowTemplate.Height = 30
        Me.DataGridPafECF.Size = New System.Drawing.Size(815, 377)
        Me.DataGridPafECF.TabIndex = 1
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "idRespostaBlocoX"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.HeaderText = "Recibo"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.HeaderText = "Tipo"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.Width = 60
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.HeaderText = "DataRef"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.Width = 120
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.HeaderText = "CodEstado"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.Width = 50
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.HeaderText = "DescricaoEstado"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Width = 280
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.HeaderText = "Mensagem"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Width = 500
        '
        'IdEcfImprimir
        '
        Me.IdEcfImprimir.HeaderText = "IdEcfImprimir"
        Me.IdEcfImprimir.Name = "IdEcfImprimir"
        Me.IdEcfImprimir.ReadOnly = True
        '
        'IdEstoqueMensal
        '
        Me.IdEstoqueMensal.HeaderText = "IdEstoqueMensal"
        Me.IdEstoqueMensal.Name = "IdEstoqueMensal"
        Me.IdEstoqueMensal.ReadOnly = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ArquivoToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(882, 24)
        Me.MenuStrip1.TabIndex = 5
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'ArquivoToolStripMenuItem
        '
        Me.ArquivoToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConfiguraçãoToolStripMenuItem, Me.ExportarXmlsToolStripMenuItem, Me.ConferênciaXMLToolStripMenuItem, Me.AnexosTrocaCNPJToolStripMenuItem, Me.SairToolStripMenuItem})
        Me.ArquivoToolStripMenuItem.Name = "ArquivoToolStripMenuItem"
        Me.ArquivoToolStripMenuItem.ShowShortcutKeys = False
        Me.ArquivoToolStripMenuItem.Size = New System.Drawing.Size(61, 20)
        Me.ArquivoToolStripMenuItem.Text = "&Arquivo"
        '
        'ConfiguraçãoToolStripMenuItem
        '
        Me.ConfiguraçãoToolStripMenuItem.Name = "ConfiguraçãoToolStripMenuItem"
        Me.ConfiguraçãoToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ConfiguraçãoToolStripMenuItem.Text = "&Configuração"
        '
        'ExportarXmlsToolStripMenuItem
        '
        Me.ExportarXmlsToolStripMenuItem.Name = "ExportarXmlsToolStripMenuItem"
        Me.ExportarXmlsToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ExportarXmlsToolStripMenuItem.Text = "&Exportar Xmls"
        '
        'ConferênciaXMLToolStripMenuItem
        '
        Me.ConferênciaXMLToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NúmeroAusenteToolStripMenuItem, Me.ContadorNFCEToolStripMenuItem, Me.GerarChaveToolStripMenuItem, Me.cbrelatorioXML})
        Me.ConferênciaXMLToolStripMenuItem.Name = "ConferênciaXMLToolStripMenuItem"
        Me.ConferênciaXMLToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.ConferênciaXMLToolStripMenuItem.Text = "Conferência NFCE"
        '
        'NúmeroAusenteToolStripMenuItem
        '
        Me.NúmeroAusenteToolStripMenuItem.Name = "NúmeroAusenteToolStripMenuItem"
        Me.NúmeroAusenteToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.NúmeroAusenteToolStripMenuItem.Text = "Conferência Número ausente"
        '
        'ContadorNFCEToolStripMenuItem
        '
        Me.ContadorNFCEToolStripMenuItem.Name = "ContadorNFCEToolStripMenuItem"
        Me.ContadorNFCEToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.ContadorNFCEToolStripMenuItem.Text = "Contador NFCE"
        '
        'GerarChaveToolStripMenuItem
        '
        Me.GerarChaveToolStripMenuItem.Name = "GerarChaveToolStripMenuItem"
        Me.GerarChaveToolStripMenuItem.Size = New System.Drawing.Size(229, 22)
        Me.GerarChaveToolStripMenuItem.Text = "Gerar Chave"
        '
        'cbrelatorioXML
        '
        Me.cbrelatorioXML.Name = "cbrelatorioXML"
        Me.cbrelatorioXML.Size = New System.Drawing.Size(229, 22)
        Me.cbrelatorioXML.Text = "Gera Relatorio XML"
        '
        'AnexosTrocaCNPJToolStripMenuItem
        '
        Me.AnexosTrocaCNPJToolStripMenuItem.Name = "AnexosTrocaCNPJToolStripMenuItem"
        Me.AnexosTrocaCNPJToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.AnexosTrocaCNPJToolStripMenuItem.Text = "Anexos troca CNPJ"
        '
        'SairToolStripMenuItem
        '
        Me.SairToolStripMenuItem.Name = "SairToolStripMenuItem"
        Me.SairToolStripMenuItem.Size = New System.Drawing.Size(173, 22)
        Me.SairToolStripMenuItem.Text = "&Sair"
        '
        'txtDataInicio
        '
        Me.txtDataInicio.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataInicio.Location = New System.Drawing.Point(19, 47)
        Me.txtDataInicio.Name = "txtDataInicio"
        Me.txtDataInicio.Size = New System.Drawing.Size(100, 26)
        Me.txtDataInicio.TabIndex = 6
        '
        'txtDataFinal
        '
        Me.txtDataFinal.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataFinal.Location = New System.Drawing.Point(142, 48)
        Me.txtDataFinal.Name = "txtDataFinal"
        Me.txtDataFinal.Size = New System.Drawing.Size(100, 26)
        Me.txtDataFinal.TabIndex = 7
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(59, 13)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "Data inicial"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(139, 27)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(52, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Data final"
        '
        'btnPesquisar
        '
        Me.btnPesquisar.BackColor = System.Drawing.Color.SteelBlue
        Me.btnPesquisar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnPesquisar.ForeColor = System.Drawing.Color.White
        Me.btnPesquisar.Location = New System.Drawing.Point(262, 43)
        Me.btnPesquisar.Name = "btnPesquisar"
        Me.btnPesquisar.Size = New System.Drawing.Size(136, 36)
        Me.btnPesquisar.TabIndex = 10
        Me.btnPesquisar.Text = "Pesquisar"
        Me.btnPesquisar.UseVisualStyleBackColor = False
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'lblTipoemissao
        '
        Me.lblTipoemissao.AutoSize = True
        Me.lblTipoemissao.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTipoemissao.ForeColor = System.Drawing.Color.Black
        Me.lblTipoemissao.Location = New System.Drawing.Point(356, 9)
        Me.lblTipoemissao.Name = "lblTipoemissao"
        Me.lblTipoemissao.Size = New System.Drawing.Size(138, 20)
        Me.lblTipoemissao.TabIndex = 11
        Me.lblTipoemissao.Text = "Emissao Normal"
        '
        'TimerPafEcf
        '
        Me.TimerPafEcf.Interval = 30000
        '
        'btnRemover
        '
        Me.btnRemover.BackColor = System.Drawing.Color.LightCoral
        Me.btnRemover.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnRemover.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRemover.ForeColor = System.Drawing.Color.White
        Me.btnRemover.Location = New System.Drawing.Point(473, 338)
        Me.btnRemover.Name = "btnRemover"
        Me.btnRemover.Size = New System.Drawing.Size(150, 43)
        Me.btnRemover.TabIndex = 10
        Me.btnRemover.Text = "Remover NFce"
        Me.btnRemover.UseVisualStyleBackColor = False
        '
        'frmPrincipal
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(882, 605)
        Me.Controls.Add(Me.lblTipoemissao)
        Me.Controls.Add(Me.btnPesquisar)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.txtDataFinal)
        Me.Controls.Add(Me.txtDataInicio)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.btnConsultar)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MaximizeBox = False
        Me.Name = "frmPrincipal"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "NFC-e"
        Me.TabControl1.ResumeLayout(False)
        Me.tbNfceTransmitidas.ResumeLayout(False)
        CType(Me.dgvNfceTransmitidas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tbNfcePendentes.ResumeLayout(False)
        Me.tbNfcePendentes.PerformLayout()
        CType(Me.dgvNfcePendentes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        CType(Me.dgvCanceladas, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.dgvInutilizacoes, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.dgvContingencia, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        CType(Me.DataGridPafECF, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
