<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConferenciaXml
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
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbNroSerie = New System.Windows.Forms.ComboBox()
        Me.txtDataFinal = New System.Windows.Forms.MaskedTextBox()
        Me.txtDataInicial = New System.Windows.Forms.MaskedTextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnConferir = New System.Windows.Forms.Button()
        Me.dgvNfceFaltante = New System.Windows.Forms.DataGridView()
        Me.idNfce = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ckSelecionado = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Número = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Chave = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Recibo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.txtQtde = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.txtNumNfce = New System.Windows.Forms.MaskedTextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.txtChave = New System.Windows.Forms.MaskedTextBox()
        Me.cmbSerieXml = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtDataEmissao = New System.Windows.Forms.MaskedTextBox()
        Me.pnlNumAusente = New System.Windows.Forms.Panel()
        Me.btnCorrigirWebApi = New System.Windows.Forms.Button()
        Me.btnCorrigir = New System.Windows.Forms.Button()
        Me.pnlGeraChave = New System.Windows.Forms.Panel()
        Me.pnlContador = New System.Windows.Forms.Panel()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.lbltotBD = New System.Windows.Forms.Label()
        Me.lblCancelamentoBD = New System.Windows.Forms.Label()
        Me.lblsubTotBd = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.lblqtdeValidoBd = New System.Windows.Forms.Label()
        Me.lblQtdeArquivoBd = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.lblTotalArquivo = New System.Windows.Forms.Label()
        Me.lblCancelamentoArquivo = New System.Windows.Forms.Label()
        Me.lblSubtotalArquivo = New System.Windows.Forms.Label()
        Me.lblInvalidoArquivo = New System.Windows.Forms.Label()
        Me.lblvalidoArquivo = New System.Windows.Forms.Label()
        Me.lblQtdeArquivo = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.cmbSerieValidador = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.txtCaminhoCanceladas = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.btnSelecionarPasta = New System.Windows.Forms.Button()
        Me.txtCaminho = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.txtDataFinalValidador = New System.Windows.Forms.MaskedTextBox()
        Me.txtDataInicioValidador = New System.Windows.Forms.MaskedTextBox()
        Me.dgvNfceAusenteBD = New System.Windows.Forms.DataGridView()
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Serie = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.motivo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BtnValidar = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.FolderBrowserDialog2 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        CType(Me.dgvNfceFaltante, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.pnlNumAusente.SuspendLayout()
        Me.pnlGeraChave.SuspendLayout()
        Me.pnlContador.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        CType(Me.dgvNfceAusenteBD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(324, 20)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(36, 15)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Serie"
        '
        'cmbNroSerie
        '
        Me.cmbNroSerie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNroSerie.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbNroSerie.FormattingEnabled = True
        Me.cmbNroSerie.Location = New System.Drawing.Point(327, 36)
        Me.cmbNroSerie.Name = "cmbNroSerie"
        Me.cmbNroSerie.Size = New System.Drawing.Size(233, 28)
        Me.cmbNroSerie.TabIndex = 18
        '
        'txtDataFinal
        '
        Me.txtDataFinal.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataFinal.Location = New System.Drawing.Point(164, 38)
        Me.txtDataFinal.Mask = "00/00/0000"
        Me.txtDataFinal.Name = "txtDataFinal"
        Me.txtDataFinal.Size = New System.Drawing.Size(124, 26)
        Me.txtDataFinal.TabIndex = 15
        Me.txtDataFinal.ValidatingType = GetType(Date)
        '
        'txtDataInicial
        '
        Me.txtDataInicial.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataInicial.Location = New System.Drawing.Point(13, 38)
        Me.txtDataInicial.Mask = "00/00/0000"
        Me.txtDataInicial.Name = "txtDataInicial"
        Me.txtDataInicial.Size = New System.Drawing.Size(124, 26)
        Me.txtDataInicial.TabIndex = 14
        Me.txtDataInicial.ValidatingType = GetType(Date)
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(161, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(59, 15)
        Me.Label3.TabIndex = 17
        Me.Label3.Text = "Data final"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(10, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(68, 15)
        Me.Label2.TabIndex = 16
        Me.Label2.Text = "Data inicial"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmbNroSerie)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.txtDataFinal)
        Me.GroupBox1.Controls.Add(Me.txtDataInicial)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(14, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(700, 88)
        Me.GroupBox1.TabIndex = 20
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Conferência"
        '
        'btnConferir
        '
        Me.btnConferir.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.btnConferir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnConferir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnConferir.ForeColor = System.Drawing.Color.Black
        Me.btnConferir.Location = New System.Drawing.Point(500, 563)
        Me.btnConferir.Name = "btnConferir"
        Me.btnConferir.Size = New System.Drawing.Size(214, 38)
        Me.btnConferir.TabIndex = 21
        Me.btnConferir.Text = "Conferir"
        Me.btnConferir.UseVisualStyleBackColor = False
        '
        'dgvNfceFaltante
        '
        Me.dgvNfceFaltante.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNfceFaltante.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.idNfce, Me.ckSelecionado, Me.Número, Me.Chave, Me.Recibo})
        Me.dgvNfceFaltante.Location = New System.Drawing.Point(14, 129)
        Me.dgvNfceFaltante.Name = "dgvNfceFaltante"
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvNfceFaltante.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.dgvNfceFaltante.RowHeadersVisible = False
        Me.dgvNfceFaltante.Size = New System.Drawing.Size(700, 394)
        Me.dgvNfceFaltante.TabIndex = 22
        '
        'idNfce
        '
        Me.idNfce.HeaderText = "idNfce"
        Me.idNfce.Name = "idNfce"
        Me.idNfce.Visible = False
        '
        'ckSelecionado
        '
        Me.ckSelecionado.HeaderText = "Selecionar"
        Me.ckSelecionado.Name = "ckSelecionado"
        Me.ckSelecionado.Width = 60
        '
        'Número
        '
        Me.Número.HeaderText = "Número NFce"
        Me.Número.Name = "Número"
        '
        'Chave
        '
        Me.Chave.HeaderText = "Chave Nfce"
        Me.Chave.Name = "Chave"
        Me.Chave.Width = 432
        '
        'Recibo
        '
        Me.Recibo.HeaderText = "Recibo"
        Me.Recibo.Name = "Recibo"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(185, 100)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(370, 25)
        Me.Label1.TabIndex = 23
        Me.Label1.Text = "Lista chave e número NFCE ausente."
        '
        'txtQtde
        '
        Me.txtQtde.AutoSize = True
        Me.txtQtde.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtQtde.Location = New System.Drawing.Point(12, 528)
        Me.txtQtde.Name = "txtQtde"
        Me.txtQtde.Size = New System.Drawing.Size(154, 24)
        Me.txtQtde.TabIndex = 24
        Me.txtQtde.Text = "NFCE ausente: 0"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Button1)
        Me.GroupBox2.Controls.Add(Me.Label8)
        Me.GroupBox2.Controls.Add(Me.txtNumNfce)
        Me.GroupBox2.Controls.Add(Me.Label7)
        Me.GroupBox2.Controls.Add(Me.txtChave)
        Me.GroupBox2.Controls.Add(Me.cmbSerieXml)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.txtDataEmissao)
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(700, 121)
        Me.GroupBox2.TabIndex = 25
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Gerar Chave"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.Button1.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.Button1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button1.ForeColor = System.Drawing.Color.Black
        Me.Button1.Location = New System.Drawing.Point(566, 77)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(128, 38)
        Me.Button1.TabIndex = 26
        Me.Button1.Text = "Gerar"
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(291, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(95, 16)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Número NFCE"
        '
        'txtNumNfce
        '
        Me.txtNumNfce.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNumNfce.Location = New System.Drawing.Point(294, 35)
        Me.txtNumNfce.Name = "txtNumNfce"
        Me.txtNumNfce.Size = New System.Drawing.Size(266, 27)
        Me.txtNumNfce.TabIndex = 22
        Me.txtNumNfce.ValidatingType = GetType(Date)
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(6, 70)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(47, 16)
        Me.Label7.TabIndex = 21
        Me.Label7.Text = "Chave"
        '
        'txtChave
        '
        Me.txtChave.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtChave.Location = New System.Drawing.Point(9, 89)
        Me.txtChave.Name = "txtChave"
        Me.txtChave.Size = New System.Drawing.Size(551, 26)
        Me.txtChave.TabIndex = 20
        Me.txtChave.ValidatingType = GetType(Date)
        '
        'cmbSerieXml
        '
        Me.cmbSerieXml.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSerieXml.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSerieXml.FormattingEnabled = True
        Me.cmbSerieXml.Location = New System.Drawing.Point(142, 35)
        Me.cmbSerieXml.Name = "cmbSerieXml"
        Me.cmbSerieXml.Size = New System.Drawing.Size(146, 28)
        Me.cmbSerieXml.TabIndex = 18
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(139, 19)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(40, 16)
        Me.Label5.TabIndex = 19
        Me.Label5.Text = "Série"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(6, 19)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(92, 16)
        Me.Label6.TabIndex = 16
        Me.Label6.Text = "Data emissão"
        '
        'txtDataEmissao
        '
        Me.txtDataEmissao.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataEmissao.Location = New System.Drawing.Point(9, 37)
        Me.txtDataEmissao.Mask = "00/00/0000"
        Me.txtDataEmissao.Name = "txtDataEmissao"
        Me.txtDataEmissao.Size = New System.Drawing.Size(124, 26)
        Me.txtDataEmissao.TabIndex = 14
        Me.txtDataEmissao.ValidatingType = GetType(Date)
        '
        'pnlNumAusente
        '
        Me.pnlNumAusente.Controls.Add(Me.Label28)
        Me.pnlNumAusente.Controls.Add(Me.btnCorrigirWebApi)
        Me.pnlNumAusente.Controls.Add(Me.btnCorrigir)
        Me.pnlNumAusente.Controls.Add(Me.GroupBox1)
        Me.pnlNumAusente.Controls.Add(Me.btnConferir)
        Me.pnlNumAusente.Controls.Add(Me.txtQtde)
        Me.pnlNumAusente.Controls.Add(Me.dgvNfceFaltante)
        Me.pnlNumAusente.Controls.Add(Me.Label1)
        Me.pnlNumAusente.Location = New System.Drawing.Point(757, 12)
        Me.pnlNumAusente.Name = "pnlNumAusente"
        Me.pnlNumAusente.Size = New System.Drawing.Size(732, 616)
        Me.pnlNumAusente.TabIndex = 26
        Me.pnlNumAusente.Visible = False
        '
        'btnCorrigirWebApi
        '
        Me.btnCorrigirWebApi.BackColor = System.Drawing.Color.CornflowerBlue
        Me.btnCorrigirWebApi.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCorrigirWebApi.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCorrigirWebApi.ForeColor = System.Drawing.Color.Black
        Me.btnCorrigirWebApi.Location = New System.Drawing.Point(60, 563)
        Me.btnCorrigirWebApi.Name = "btnCorrigirWebApi"
        Me.btnCorrigirWebApi.Size = New System.Drawing.Size(214, 38)
        Me.btnCorrigirWebApi.TabIndex = 26
        Me.btnCorrigirWebApi.Text = "Corrigir XML"
        Me.btnCorrigirWebApi.UseVisualStyleBackColor = False
        Me.btnCorrigirWebApi.Visible = False
        '
        'btnCorrigir
        '
        Me.btnCorrigir.BackColor = System.Drawing.Color.Salmon
        Me.btnCorrigir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCorrigir.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCorrigir.ForeColor = System.Drawing.Color.Black
        Me.btnCorrigir.Location = New System.Drawing.Point(280, 563)
        Me.btnCorrigir.Name = "btnCorrigir"
        Me.btnCorrigir.Size = New System.Drawing.Size(214, 38)
        Me.btnCorrigir.TabIndex = 25
        Me.btnCorrigir.Text = "Corrigir"
        Me.btnCorrigir.UseVisualStyleBackColor = False
        '
        'pnlGeraChave
        '
        Me.pnlGeraChave.Controls.Add(Me.GroupBox2)
        Me.pnlGeraChave.Location = New System.Drawing.Point(9, 12)
        Me.pnlGeraChave.Name = "pnlGeraChave"
        Me.pnlGeraChave.Size = New System.Drawing.Size(713, 138)
        Me.pnlGeraChave.TabIndex = 27
        Me.pnlGeraChave.Visible = False
        '
        'pnlContador
        '
        Me.pnlContador.Controls.Add(Me.Label13)
        Me.pnlContador.Controls.Add(Me.GroupBox5)
        Me.pnlContador.Controls.Add(Me.GroupBox4)
        Me.pnlContador.Controls.Add(Me.RichTextBox1)
        Me.pnlContador.Controls.Add(Me.Label12)
        Me.pnlContador.Controls.Add(Me.GroupBox3)
        Me.pnlContador.Controls.Add(Me.dgvNfceAusenteBD)
        Me.pnlContador.Controls.Add(Me.BtnValidar)
        Me.pnlContador.Location = New System.Drawing.Point(1554, 12)
        Me.pnlContador.Name = "pnlContador"
        Me.pnlContador.Size = New System.Drawing.Size(732, 616)
        Me.pnlContador.TabIndex = 28
        Me.pnlContador.Visible = False
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(289, 120)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(142, 25)
        Me.Label13.TabIndex = 29
        Me.Label13.Text = "Totalizadores"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.lbltotBD)
        Me.GroupBox5.Controls.Add(Me.lblCancelamentoBD)
        Me.GroupBox5.Controls.Add(Me.lblsubTotBd)
        Me.GroupBox5.Controls.Add(Me.Label34)
        Me.GroupBox5.Controls.Add(Me.lblqtdeValidoBd)
        Me.GroupBox5.Controls.Add(Me.lblQtdeArquivoBd)
        Me.GroupBox5.Controls.Add(Me.Label20)
        Me.GroupBox5.Controls.Add(Me.Label21)
        Me.GroupBox5.Controls.Add(Me.Label22)
        Me.GroupBox5.Controls.Add(Me.Label23)
        Me.GroupBox5.Controls.Add(Me.Label24)
        Me.GroupBox5.Controls.Add(Me.Label25)
        Me.GroupBox5.Location = New System.Drawing.Point(397, 148)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(311, 184)
        Me.GroupBox5.TabIndex = 28
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Total Banco"
        '
        'lbltotBD
        '
        Me.lbltotBD.AutoSize = True
        Me.lbltotBD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbltotBD.Location = New System.Drawing.Point(185, 158)
        Me.lbltotBD.Name = "lbltotBD"
        Me.lbltotBD.Size = New System.Drawing.Size(14, 15)
        Me.lbltotBD.TabIndex = 41
        Me.lbltotBD.Text = "0"
        '
        'lblCancelamentoBD
        '
        Me.lblCancelamentoBD.AutoSize = True
        Me.lblCancelamentoBD.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCancelamentoBD.Location = New System.Drawing.Point(185, 131)
        Me.lblCancelamentoBD.Name = "lblCancelamentoBD"
        Me.lblCancelamentoBD.Size = New System.Drawing.Size(14, 15)
        Me.lblCancelamentoBD.TabIndex = 40
        Me.lblCancelamentoBD.Text = "0"
        '
        'lblsubTotBd
        '
        Me.lblsubTotBd.AutoSize = True
        Me.lblsubTotBd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblsubTotBd.Location = New System.Drawing.Point(185, 104)
        Me.lblsubTotBd.Name = "lblsubTotBd"
        Me.lblsubTotBd.Size = New System.Drawing.Size(14, 15)
        Me.lblsubTotBd.TabIndex = 39
        Me.lblsubTotBd.Text = "0"
        '
        'Label34
        '
        Me.Label34.AutoSize = True
        Me.Label34.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label34.Location = New System.Drawing.Point(185, 77)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(14, 15)
        Me.Label34.TabIndex = 38
        Me.Label34.Text = "0"
        '
        'lblqtdeValidoBd
        '
        Me.lblqtdeValidoBd.AutoSize = True
        Me.lblqtdeValidoBd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblqtdeValidoBd.Location = New System.Drawing.Point(185, 50)
        Me.lblqtdeValidoBd.Name = "lblqtdeValidoBd"
        Me.lblqtdeValidoBd.Size = New System.Drawing.Size(14, 15)
        Me.lblqtdeValidoBd.TabIndex = 37
        Me.lblqtdeValidoBd.Text = "0"
        '
        'lblQtdeArquivoBd
        '
        Me.lblQtdeArquivoBd.AutoSize = True
        Me.lblQtdeArquivoBd.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQtdeArquivoBd.Location = New System.Drawing.Point(185, 23)
        Me.lblQtdeArquivoBd.Name = "lblQtdeArquivoBd"
        Me.lblQtdeArquivoBd.Size = New System.Drawing.Size(14, 15)
        Me.lblQtdeArquivoBd.TabIndex = 36
        Me.lblQtdeArquivoBd.Text = "0"
        '
        'Label20
        '
        Me.Label20.AutoSize = True
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(16, 158)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(46, 15)
        Me.Label20.TabIndex = 35
        Me.Label20.Text = "Total: : "
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Location = New System.Drawing.Point(16, 131)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(93, 15)
        Me.Label21.TabIndex = 34
        Me.Label21.Text = "Cancelamento: "
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label22.Location = New System.Drawing.Point(16, 104)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(58, 15)
        Me.Label22.TabIndex = 33
        Me.Label22.Text = "Subtotal: "
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label23.Location = New System.Drawing.Point(16, 77)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(104, 15)
        Me.Label23.TabIndex = 32
        Me.Label23.Text = "Arquivos inválidos"
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label24.Location = New System.Drawing.Point(16, 50)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(100, 15)
        Me.Label24.TabIndex = 31
        Me.Label24.Text = "Arquivos válidos: "
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.Location = New System.Drawing.Point(16, 23)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(143, 15)
        Me.Label25.TabIndex = 30
        Me.Label25.Text = "Quantidade de arquivos: "
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.lblTotalArquivo)
        Me.GroupBox4.Controls.Add(Me.lblCancelamentoArquivo)
        Me.GroupBox4.Controls.Add(Me.lblSubtotalArquivo)
        Me.GroupBox4.Controls.Add(Me.lblInvalidoArquivo)
        Me.GroupBox4.Controls.Add(Me.lblvalidoArquivo)
        Me.GroupBox4.Controls.Add(Me.lblQtdeArquivo)
        Me.GroupBox4.Controls.Add(Me.Label19)
        Me.GroupBox4.Controls.Add(Me.Label18)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.Label14)
        Me.GroupBox4.Location = New System.Drawing.Point(21, 148)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(311, 184)
        Me.GroupBox4.TabIndex = 27
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Total Arquivo"
        '
        'lblTotalArquivo
        '
        Me.lblTotalArquivo.AutoSize = True
        Me.lblTotalArquivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotalArquivo.Location = New System.Drawing.Point(174, 158)
        Me.lblTotalArquivo.Name = "lblTotalArquivo"
        Me.lblTotalArquivo.Size = New System.Drawing.Size(14, 15)
        Me.lblTotalArquivo.TabIndex = 35
        Me.lblTotalArquivo.Text = "0"
        '
        'lblCancelamentoArquivo
        '
        Me.lblCancelamentoArquivo.AutoSize = True
        Me.lblCancelamentoArquivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblCancelamentoArquivo.Location = New System.Drawing.Point(174, 131)
        Me.lblCancelamentoArquivo.Name = "lblCancelamentoArquivo"
        Me.lblCancelamentoArquivo.Size = New System.Drawing.Size(14, 15)
        Me.lblCancelamentoArquivo.TabIndex = 34
        Me.lblCancelamentoArquivo.Text = "0"
        '
        'lblSubtotalArquivo
        '
        Me.lblSubtotalArquivo.AutoSize = True
        Me.lblSubtotalArquivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSubtotalArquivo.Location = New System.Drawing.Point(174, 104)
        Me.lblSubtotalArquivo.Name = "lblSubtotalArquivo"
        Me.lblSubtotalArquivo.Size = New System.Drawing.Size(14, 15)
        Me.lblSubtotalArquivo.TabIndex = 33
        Me.lblSubtotalArquivo.Text = "0"
        '
        'lblInvalidoArquivo
        '
        Me.lblInvalidoArquivo.AutoSize = True
        Me.lblInvalidoArquivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInvalidoArquivo.Location = New System.Drawing.Point(174, 77)
        Me.lblInvalidoArquivo.Name = "lblInvalidoArquivo"
        Me.lblInvalidoArquivo.Size = New System.Drawing.Size(14, 15)
        Me.lblInvalidoArquivo.TabIndex = 32
        Me.lblInvalidoArquivo.Text = "0"
        '
        'lblvalidoArquivo
        '
        Me.lblvalidoArquivo.AutoSize = True
        Me.lblvalidoArquivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblvalidoArquivo.Location = New System.Drawing.Point(174, 50)
        Me.lblvalidoArquivo.Name = "lblvalidoArquivo"
        Me.lblvalidoArquivo.Size = New System.Drawing.Size(14, 15)
        Me.lblvalidoArquivo.TabIndex = 31
        Me.lblvalidoArquivo.Text = "0"
        '
        'lblQtdeArquivo
        '
        Me.lblQtdeArquivo.AutoSize = True
        Me.lblQtdeArquivo.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblQtdeArquivo.Location = New System.Drawing.Point(174, 23)
        Me.lblQtdeArquivo.Name = "lblQtdeArquivo"
        Me.lblQtdeArquivo.Size = New System.Drawing.Size(14, 15)
        Me.lblQtdeArquivo.TabIndex = 30
        Me.lblQtdeArquivo.Text = "0"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(11, 158)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(46, 15)
        Me.Label19.TabIndex = 29
        Me.Label19.Text = "Total: : "
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(11, 131)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(93, 15)
        Me.Label18.TabIndex = 28
        Me.Label18.Text = "Cancelamento: "
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(11, 104)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(58, 15)
        Me.Label17.TabIndex = 27
        Me.Label17.Text = "Subtotal: "
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(11, 77)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(104, 15)
        Me.Label16.TabIndex = 26
        Me.Label16.Text = "Arquivos inválidos"
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(11, 50)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(100, 15)
        Me.Label15.TabIndex = 25
        Me.Label15.Text = "Arquivos válidos: "
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(11, 23)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(143, 15)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "Quantidade de arquivos: "
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Location = New System.Drawing.Point(14, 525)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.Size = New System.Drawing.Size(495, 40)
        Me.RichTextBox1.TabIndex = 26
        Me.RichTextBox1.Text = "Info: Comparação entre arquivo e banco de dados taltatix, caso o arquivo exista e n" &
    "ão esteja presente no banco, será listado em NFCE ausente."
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(215, 333)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(332, 25)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "NFCE ausente no banco Taltatix"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Label27)
        Me.GroupBox3.Controls.Add(Me.cmbSerieValidador)
        Me.GroupBox3.Controls.Add(Me.Label26)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.txtCaminhoCanceladas)
        Me.GroupBox3.Controls.Add(Me.Label9)
        Me.GroupBox3.Controls.Add(Me.btnSelecionarPasta)
        Me.GroupBox3.Controls.Add(Me.txtCaminho)
        Me.GroupBox3.Controls.Add(Me.Label10)
        Me.GroupBox3.Controls.Add(Me.Label11)
        Me.GroupBox3.Controls.Add(Me.txtDataFinalValidador)
        Me.GroupBox3.Controls.Add(Me.txtDataInicioValidador)
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(9, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(700, 114)
        Me.GroupBox3.TabIndex = 24
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Contador NFCE"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(10, 65)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(36, 15)
        Me.Label27.TabIndex = 25
        Me.Label27.Text = "Serie"
        '
        'cmbSerieValidador
        '
        Me.cmbSerieValidador.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSerieValidador.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbSerieValidador.FormattingEnabled = True
        Me.cmbSerieValidador.Location = New System.Drawing.Point(13, 81)
        Me.cmbSerieValidador.Name = "cmbSerieValidador"
        Me.cmbSerieValidador.Size = New System.Drawing.Size(233, 28)
        Me.cmbSerieValidador.TabIndex = 24
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(293, 66)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(154, 15)
        Me.Label26.TabIndex = 23
        Me.Label26.Text = "Local arquivos Cancelados"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(619, 84)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(75, 23)
        Me.Button2.TabIndex = 22
        Me.Button2.Text = "Selecionar pasta"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'txtCaminhoCanceladas
        '
        Me.txtCaminhoCanceladas.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCaminhoCanceladas.Location = New System.Drawing.Point(296, 84)
        Me.txtCaminhoCanceladas.Name = "txtCaminhoCanceladas"
        Me.txtCaminhoCanceladas.Size = New System.Drawing.Size(324, 24)
        Me.txtCaminhoCanceladas.TabIndex = 21
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(293, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(138, 15)
        Me.Label9.TabIndex = 20
        Me.Label9.Text = "Local arquivos enviados"
        '
        'btnSelecionarPasta
        '
        Me.btnSelecionarPasta.Location = New System.Drawing.Point(619, 38)
        Me.btnSelecionarPasta.Name = "btnSelecionarPasta"
        Me.btnSelecionarPasta.Size = New System.Drawing.Size(75, 23)
        Me.btnSelecionarPasta.TabIndex = 19
        Me.btnSelecionarPasta.Text = "Selecionar pasta"
        Me.btnSelecionarPasta.UseVisualStyleBackColor = True
        '
        'txtCaminho
        '
        Me.txtCaminho.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCaminho.Location = New System.Drawing.Point(296, 38)
        Me.txtCaminho.Name = "txtCaminho"
        Me.txtCaminho.Size = New System.Drawing.Size(324, 24)
        Me.txtCaminho.TabIndex = 18
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(10, 20)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(68, 15)
        Me.Label10.TabIndex = 16
        Me.Label10.Text = "Data inicial"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(161, 20)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(59, 15)
        Me.Label11.TabIndex = 17
        Me.Label11.Text = "Data final"
        '
        'txtDataFinalValidador
        '
        Me.txtDataFinalValidador.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataFinalValidador.Location = New System.Drawing.Point(164, 38)
        Me.txtDataFinalValidador.Mask = "00/00/0000"
        Me.txtDataFinalValidador.Name = "txtDataFinalValidador"
        Me.txtDataFinalValidador.Size = New System.Drawing.Size(124, 26)
        Me.txtDataFinalValidador.TabIndex = 15
        Me.txtDataFinalValidador.ValidatingType = GetType(Date)
        '
        'txtDataInicioValidador
        '
        Me.txtDataInicioValidador.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataInicioValidador.Location = New System.Drawing.Point(13, 38)
        Me.txtDataInicioValidador.Mask = "00/00/0000"
        Me.txtDataInicioValidador.Name = "txtDataInicioValidador"
        Me.txtDataInicioValidador.Size = New System.Drawing.Size(124, 26)
        Me.txtDataInicioValidador.TabIndex = 14
        Me.txtDataInicioValidador.ValidatingType = GetType(Date)
        '
        'dgvNfceAusenteBD
        '
        Me.dgvNfceAusenteBD.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvNfceAusenteBD.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.Serie, Me.DataGridViewTextBoxColumn2, Me.motivo})
        Me.dgvNfceAusenteBD.Location = New System.Drawing.Point(9, 358)
        Me.dgvNfceAusenteBD.Name = "dgvNfceAusenteBD"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvNfceAusenteBD.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvNfceAusenteBD.RowHeadersVisible = False
        Me.dgvNfceAusenteBD.Size = New System.Drawing.Size(700, 163)
        Me.dgvNfceAusenteBD.TabIndex = 23
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.HeaderText = "Número NFce"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        '
        'Serie
        '
        Me.Serie.HeaderText = "Série"
        Me.Serie.Name = "Serie"
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.HeaderText = "Chave Nfce"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.Width = 532
        '
        'motivo
        '
        Me.motivo.HeaderText = "Motivo"
        Me.motivo.Name = "motivo"
        '
        'BtnValidar
        '
        Me.BtnValidar.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.BtnValidar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.BtnValidar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnValidar.ForeColor = System.Drawing.Color.Black
        Me.BtnValidar.Location = New System.Drawing.Point(515, 527)
        Me.BtnValidar.Name = "BtnValidar"
        Me.BtnValidar.Size = New System.Drawing.Size(194, 38)
        Me.BtnValidar.TabIndex = 22
        Me.BtnValidar.Text = "Validar"
        Me.BtnValidar.UseVisualStyleBackColor = False
        '
        'FolderBrowserDialog1
        '
        '
        'FolderBrowserDialog2
        '
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(210, 536)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(364, 13)
        Me.Label28.TabIndex = 20
        Me.Label28.Text = "*Se nao constar na SEFAZ vai inutilizar automaticamente pelo botão Corrigir"
        '
        'frmConferenciaXml
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(2556, 773)
        Me.Controls.Add(Me.pnlContador)
        Me.Controls.Add(Me.pnlGeraChave)
        Me.Controls.Add(Me.pnlNumAusente)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmConferenciaXml"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Conferência XML"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.dgvNfceFaltante, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.pnlNumAusente.ResumeLayout(False)
        Me.pnlNumAusente.PerformLayout()
        Me.pnlGeraChave.ResumeLayout(False)
        Me.pnlContador.ResumeLayout(False)
        Me.pnlContador.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        CType(Me.dgvNfceAusenteBD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbNroSerie As System.Windows.Forms.ComboBox
    Friend WithEvents txtDataFinal As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtDataInicial As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnConferir As System.Windows.Forms.Button
    Friend WithEvents dgvNfceFaltante As System.Windows.Forms.DataGridView
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtQtde As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents txtNumNfce As System.Windows.Forms.MaskedTextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtChave As System.Windows.Forms.MaskedTextBox
    Friend WithEvents cmbSerieXml As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtDataEmissao As System.Windows.Forms.MaskedTextBox
    Friend WithEvents pnlNumAusente As System.Windows.Forms.Panel
    Friend WithEvents pnlGeraChave As System.Windows.Forms.Panel
    Friend WithEvents pnlContador As System.Windows.Forms.Panel
    Friend WithEvents BtnValidar As System.Windows.Forms.Button
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents btnSelecionarPasta As System.Windows.Forms.Button
    Friend WithEvents txtCaminho As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtDataFinalValidador As System.Windows.Forms.MaskedTextBox
    Friend WithEvents txtDataInicioValidador As System.Windows.Forms.MaskedTextBox
    Friend WithEvents dgvNfceAusenteBD As System.Windows.Forms.DataGridView
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnCorrigir As Button
    Friend WithEvents idNfce As DataGridViewTextBoxColumn
    Friend WithEvents ckSelecionado As DataGridViewCheckBoxColumn
    Friend WithEvents Número As DataGridViewTextBoxColumn
    Friend WithEvents Chave As DataGridViewTextBoxColumn
    Friend WithEvents Recibo As DataGridViewTextBoxColumn
    Friend WithEvents Label17 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label21 As Label
    Friend WithEvents Label22 As Label
    Friend WithEvents Label23 As Label
    Friend WithEvents Label24 As Label
    Friend WithEvents Label25 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents lbltotBD As Label
    Friend WithEvents lblCancelamentoBD As Label
    Friend WithEvents lblsubTotBd As Label
    Friend WithEvents Label34 As Label
    Friend WithEvents lblqtdeValidoBd As Label
    Friend WithEvents lblQtdeArquivoBd As Label
    Friend WithEvents lblTotalArquivo As Label
    Friend WithEvents lblCancelamentoArquivo As Label
    Friend WithEvents lblSubtotalArquivo As Label
    Friend WithEvents lblInvalidoArquivo As Label
    Friend WithEvents lblvalidoArquivo As Label
    Friend WithEvents lblQtdeArquivo As Label
    Friend WithEvents Label26 As Label
    Friend WithEvents Button2 As Button
    Friend WithEvents txtCaminhoCanceladas As TextBox
    Friend WithEvents FolderBrowserDialog2 As FolderBrowserDialog
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents Serie As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents motivo As DataGridViewTextBoxColumn
    Friend WithEvents Label27 As Label
    Friend WithEvents cmbSerieValidador As ComboBox
    Friend WithEvents btnCorrigirWebApi As Button
    Friend WithEvents Label28 As Label
End Class
