<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmConfiguracao
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblrazao = New System.Windows.Forms.Label()
        Me.txtCertificado = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.btnSelecionar = New System.Windows.Forms.Button()
        Me.txtSerie = New System.Windows.Forms.TextBox()
        Me.txtNroNFce = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.ckHabilitaNFCe = New System.Windows.Forms.CheckBox()
        Me.btnSalvar = New System.Windows.Forms.Button()
        Me.cmbAmbiente = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtIdToken = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.txtTokenCSC = New System.Windows.Forms.TextBox()
        Me.cmbTempoEspera = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmbEmissao = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.chkEmailNFCe = New System.Windows.Forms.CheckBox()
        Me.ckEnvioXml = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.btnCadLojaAux2 = New System.Windows.Forms.Button()
        Me.txtCertificadoAux = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.btnSelecionarAux = New System.Windows.Forms.Button()
        Me.txtSerieAux = New System.Windows.Forms.TextBox()
        Me.txtNroNfceAux = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.txtTokenCSCAux = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.txtIdTokenAux = New System.Windows.Forms.TextBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.btnCadLojaaux3 = New System.Windows.Forms.Button()
        Me.txtSerieAux3 = New System.Windows.Forms.TextBox()
        Me.txtNroNfceAux3 = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.txtTokenCSCAux3 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.txtIdTokenAux3 = New System.Windows.Forms.TextBox()
        Me.txtCertificadoAux3 = New System.Windows.Forms.TextBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.btnSelCertificaAuxiliar3 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblrazao
        '
        Me.lblrazao.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblrazao.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblrazao.ForeColor = System.Drawing.Color.Red
        Me.lblrazao.Location = New System.Drawing.Point(24, 13)
        Me.lblrazao.Name = "lblrazao"
        Me.lblrazao.Size = New System.Drawing.Size(572, 24)
        Me.lblrazao.TabIndex = 0
        Me.lblrazao.Text = "RAZÃO SOCIAL"
        Me.lblrazao.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'txtCertificado
        '
        Me.txtCertificado.Location = New System.Drawing.Point(33, 76)
        Me.txtCertificado.Name = "txtCertificado"
        Me.txtCertificado.ReadOnly = True
        Me.txtCertificado.Size = New System.Drawing.Size(381, 20)
        Me.txtCertificado.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(30, 55)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(113, 16)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Certificado Digital"
        '
        'btnSelecionar
        '
        Me.btnSelecionar.BackColor = System.Drawing.Color.Khaki
        Me.btnSelecionar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionar.Location = New System.Drawing.Point(439, 66)
        Me.btnSelecionar.Name = "btnSelecionar"
        Me.btnSelecionar.Size = New System.Drawing.Size(104, 33)
        Me.btnSelecionar.TabIndex = 3
        Me.btnSelecionar.Text = "Selecionar"
        Me.btnSelecionar.UseVisualStyleBackColor = False
        '
        'txtSerie
        '
        Me.txtSerie.Location = New System.Drawing.Point(33, 245)
        Me.txtSerie.Name = "txtSerie"
        Me.txtSerie.Size = New System.Drawing.Size(173, 20)
        Me.txtSerie.TabIndex = 4
        '
        'txtNroNFce
        '
        Me.txtNroNFce.Location = New System.Drawing.Point(33, 300)
        Me.txtNroNFce.Name = "txtNroNFce"
        Me.txtNroNFce.Size = New System.Drawing.Size(173, 20)
        Me.txtNroNFce.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(30, 281)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(69, 16)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Nro NFCE"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(30, 226)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(65, 16)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Nro Serie"
        '
        'ckHabilitaNFCe
        '
        Me.ckHabilitaNFCe.AutoSize = True
        Me.ckHabilitaNFCe.Location = New System.Drawing.Point(33, 26)
        Me.ckHabilitaNFCe.Name = "ckHabilitaNFCe"
        Me.ckHabilitaNFCe.Size = New System.Drawing.Size(90, 17)
        Me.ckHabilitaNFCe.TabIndex = 10
        Me.ckHabilitaNFCe.Text = "Habilita NFce"
        Me.ckHabilitaNFCe.UseVisualStyleBackColor = True
        '
        'btnSalvar
        '
        Me.btnSalvar.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.btnSalvar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSalvar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSalvar.ForeColor = System.Drawing.Color.Black
        Me.btnSalvar.Location = New System.Drawing.Point(448, 542)
        Me.btnSalvar.Name = "btnSalvar"
        Me.btnSalvar.Size = New System.Drawing.Size(148, 33)
        Me.btnSalvar.TabIndex = 11
        Me.btnSalvar.Text = "SALVAR"
        Me.btnSalvar.UseVisualStyleBackColor = False
        '
        'cmbAmbiente
        '
        Me.cmbAmbiente.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAmbiente.FormattingEnabled = True
        Me.cmbAmbiente.Items.AddRange(New Object() {"Produção", "Homologação"})
        Me.cmbAmbiente.Location = New System.Drawing.Point(33, 127)
        Me.cmbAmbiente.Name = "cmbAmbiente"
        Me.cmbAmbiente.Size = New System.Drawing.Size(173, 21)
        Me.cmbAmbiente.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(30, 108)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(65, 16)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Ambiente"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label5.Location = New System.Drawing.Point(30, 329)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(63, 16)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "ID Token"
        '
        'txtIdToken
        '
        Me.txtIdToken.Location = New System.Drawing.Point(33, 348)
        Me.txtIdToken.Name = "txtIdToken"
        Me.txtIdToken.Size = New System.Drawing.Size(173, 20)
        Me.txtIdToken.TabIndex = 14
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(30, 381)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(77, 16)
        Me.Label6.TabIndex = 17
        Me.Label6.Text = "Token CSC"
        '
        'txtTokenCSC
        '
        Me.txtTokenCSC.Location = New System.Drawing.Point(33, 400)
        Me.txtTokenCSC.Name = "txtTokenCSC"
        Me.txtTokenCSC.Size = New System.Drawing.Size(173, 20)
        Me.txtTokenCSC.TabIndex = 16
        '
        'cmbTempoEspera
        '
        Me.cmbTempoEspera.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbTempoEspera.FormattingEnabled = True
        Me.cmbTempoEspera.Items.AddRange(New Object() {"3", "5", "8", "10", ""})
        Me.cmbTempoEspera.Location = New System.Drawing.Point(33, 186)
        Me.cmbTempoEspera.Name = "cmbTempoEspera"
        Me.cmbTempoEspera.Size = New System.Drawing.Size(173, 23)
        Me.cmbTempoEspera.TabIndex = 18
        Me.cmbTempoEspera.Text = "5"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(30, 167)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(154, 16)
        Me.Label7.TabIndex = 19
        Me.Label7.Text = "Tempo espera consulta "
        '
        'Label8
        '
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.Location = New System.Drawing.Point(220, 171)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(323, 38)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "tempo que o sistema aguarda entre as consultas(em segundos). Alguns estados como o" & _
            " PR precisam de um termpo maior, pois apresentam mensagem de consumo indevido"
        '
        'cmbEmissao
        '
        Me.cmbEmissao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbEmissao.FormattingEnabled = True
        Me.cmbEmissao.Items.AddRange(New Object() {"Normal", "Contingência"})
        Me.cmbEmissao.Location = New System.Drawing.Point(222, 127)
        Me.cmbEmissao.Name = "cmbEmissao"
        Me.cmbEmissao.Size = New System.Drawing.Size(173, 21)
        Me.cmbEmissao.TabIndex = 21
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Location = New System.Drawing.Point(219, 108)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(64, 16)
        Me.Label9.TabIndex = 22
        Me.Label9.Text = "Emissão:"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(16, 40)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(583, 482)
        Me.TabControl1.TabIndex = 23
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label20)
        Me.TabPage1.Controls.Add(Me.chkEmailNFCe)
        Me.TabPage1.Controls.Add(Me.ckEnvioXml)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Controls.Add(Me.txtCertificado)
        Me.TabPage1.Controls.Add(Me.cmbEmissao)
        Me.TabPage1.Controls.Add(Me.Label2)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.btnSelecionar)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.txtSerie)
        Me.TabPage1.Controls.Add(Me.cmbTempoEspera)
        Me.TabPage1.Controls.Add(Me.txtNroNFce)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.txtTokenCSC)
        Me.TabPage1.Controls.Add(Me.Label3)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.ckHabilitaNFCe)
        Me.TabPage1.Controls.Add(Me.txtIdToken)
        Me.TabPage1.Controls.Add(Me.cmbAmbiente)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(575, 456)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Config"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkEmailNFCe
        '
        Me.chkEmailNFCe.AutoSize = True
        Me.chkEmailNFCe.Location = New System.Drawing.Point(222, 225)
        Me.chkEmailNFCe.Name = "chkEmailNFCe"
        Me.chkEmailNFCe.Size = New System.Drawing.Size(113, 17)
        Me.chkEmailNFCe.TabIndex = 24
        Me.chkEmailNFCe.Text = "Não imprimir NFCe"
        Me.chkEmailNFCe.UseVisualStyleBackColor = True
        '
        'ckEnvioXml
        '
        Me.ckEnvioXml.AutoSize = True
        Me.ckEnvioXml.Location = New System.Drawing.Point(129, 26)
        Me.ckEnvioXml.Name = "ckEnvioXml"
        Me.ckEnvioXml.Size = New System.Drawing.Size(134, 17)
        Me.ckEnvioXml.TabIndex = 23
        Me.ckEnvioXml.Text = "Envio Automático XML"
        Me.ckEnvioXml.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.btnCadLojaAux2)
        Me.TabPage2.Controls.Add(Me.txtCertificadoAux)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.btnSelecionarAux)
        Me.TabPage2.Controls.Add(Me.txtSerieAux)
        Me.TabPage2.Controls.Add(Me.txtNroNfceAux)
        Me.TabPage2.Controls.Add(Me.Label11)
        Me.TabPage2.Controls.Add(Me.Label12)
        Me.TabPage2.Controls.Add(Me.txtTokenCSCAux)
        Me.TabPage2.Controls.Add(Me.Label13)
        Me.TabPage2.Controls.Add(Me.Label14)
        Me.TabPage2.Controls.Add(Me.txtIdTokenAux)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(575, 456)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Config Auxiliar"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'btnCadLojaAux2
        '
        Me.btnCadLojaAux2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCadLojaAux2.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCadLojaAux2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCadLojaAux2.ForeColor = System.Drawing.Color.Black
        Me.btnCadLojaAux2.Location = New System.Drawing.Point(34, 408)
        Me.btnCadLojaAux2.Name = "btnCadLojaAux2"
        Me.btnCadLojaAux2.Size = New System.Drawing.Size(148, 33)
        Me.btnCadLojaAux2.TabIndex = 30
        Me.btnCadLojaAux2.Text = "Cadastrar Loja"
        Me.btnCadLojaAux2.UseVisualStyleBackColor = False
        '
        'txtCertificadoAux
        '
        Me.txtCertificadoAux.Location = New System.Drawing.Point(34, 54)
        Me.txtCertificadoAux.Name = "txtCertificadoAux"
        Me.txtCertificadoAux.ReadOnly = True
        Me.txtCertificadoAux.Size = New System.Drawing.Size(381, 20)
        Me.txtCertificadoAux.TabIndex = 18
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.Location = New System.Drawing.Point(31, 33)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(113, 16)
        Me.Label10.TabIndex = 19
        Me.Label10.Text = "Certificado Digital"
        '
        'btnSelecionarAux
        '
        Me.btnSelecionarAux.BackColor = System.Drawing.Color.Khaki
        Me.btnSelecionarAux.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelecionarAux.Location = New System.Drawing.Point(440, 48)
        Me.btnSelecionarAux.Name = "btnSelecionarAux"
        Me.btnSelecionarAux.Size = New System.Drawing.Size(104, 33)
        Me.btnSelecionarAux.TabIndex = 20
        Me.btnSelecionarAux.Text = "Selecionar"
        Me.btnSelecionarAux.UseVisualStyleBackColor = False
        '
        'txtSerieAux
        '
        Me.txtSerieAux.Location = New System.Drawing.Point(34, 114)
        Me.txtSerieAux.Name = "txtSerieAux"
        Me.txtSerieAux.Size = New System.Drawing.Size(173, 20)
        Me.txtSerieAux.TabIndex = 21
        '
        'txtNroNfceAux
        '
        Me.txtNroNfceAux.Location = New System.Drawing.Point(34, 169)
        Me.txtNroNfceAux.Name = "txtNroNfceAux"
        Me.txtNroNfceAux.Size = New System.Drawing.Size(173, 20)
        Me.txtNroNfceAux.TabIndex = 22
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.Location = New System.Drawing.Point(31, 250)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(77, 16)
        Me.Label11.TabIndex = 29
        Me.Label11.Text = "Token CSC"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Location = New System.Drawing.Point(31, 150)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(69, 16)
        Me.Label12.TabIndex = 23
        Me.Label12.Text = "Nro NFCE"
        '
        'txtTokenCSCAux
        '
        Me.txtTokenCSCAux.Location = New System.Drawing.Point(34, 269)
        Me.txtTokenCSCAux.Name = "txtTokenCSCAux"
        Me.txtTokenCSCAux.Size = New System.Drawing.Size(173, 20)
        Me.txtTokenCSCAux.TabIndex = 28
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(31, 95)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(65, 16)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "Nro Serie"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(31, 198)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(63, 16)
        Me.Label14.TabIndex = 27
        Me.Label14.Text = "ID Token"
        '
        'txtIdTokenAux
        '
        Me.txtIdTokenAux.Location = New System.Drawing.Point(34, 217)
        Me.txtIdTokenAux.Name = "txtIdTokenAux"
        Me.txtIdTokenAux.Size = New System.Drawing.Size(173, 20)
        Me.txtIdTokenAux.TabIndex = 26
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.btnCadLojaaux3)
        Me.TabPage3.Controls.Add(Me.txtSerieAux3)
        Me.TabPage3.Controls.Add(Me.txtNroNfceAux3)
        Me.TabPage3.Controls.Add(Me.Label16)
        Me.TabPage3.Controls.Add(Me.Label17)
        Me.TabPage3.Controls.Add(Me.txtTokenCSCAux3)
        Me.TabPage3.Controls.Add(Me.Label18)
        Me.TabPage3.Controls.Add(Me.Label19)
        Me.TabPage3.Controls.Add(Me.txtIdTokenAux3)
        Me.TabPage3.Controls.Add(Me.txtCertificadoAux3)
        Me.TabPage3.Controls.Add(Me.Label15)
        Me.TabPage3.Controls.Add(Me.btnSelCertificaAuxiliar3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(575, 456)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Config Auxiliar 3"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'btnCadLojaaux3
        '
        Me.btnCadLojaaux3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCadLojaaux3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCadLojaaux3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCadLojaaux3.ForeColor = System.Drawing.Color.Black
        Me.btnCadLojaaux3.Location = New System.Drawing.Point(35, 403)
        Me.btnCadLojaaux3.Name = "btnCadLojaaux3"
        Me.btnCadLojaaux3.Size = New System.Drawing.Size(148, 33)
        Me.btnCadLojaaux3.TabIndex = 31
        Me.btnCadLojaaux3.Text = "Cadastrar Loja"
        Me.btnCadLojaaux3.UseVisualStyleBackColor = False
        '
        'txtSerieAux3
        '
        Me.txtSerieAux3.Location = New System.Drawing.Point(35, 110)
        Me.txtSerieAux3.Name = "txtSerieAux3"
        Me.txtSerieAux3.Size = New System.Drawing.Size(173, 20)
        Me.txtSerieAux3.TabIndex = 30
        '
        'txtNroNfceAux3
        '
        Me.txtNroNfceAux3.Location = New System.Drawing.Point(35, 165)
        Me.txtNroNfceAux3.Name = "txtNroNfceAux3"
        Me.txtNroNfceAux3.Size = New System.Drawing.Size(173, 20)
        Me.txtNroNfceAux3.TabIndex = 31
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.Location = New System.Drawing.Point(32, 246)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(77, 16)
        Me.Label16.TabIndex = 37
        Me.Label16.Text = "Token CSC"
        '
        'Label17
        '
        Me.Label17.AutoSize = True
        Me.Label17.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label17.Location = New System.Drawing.Point(32, 146)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(69, 16)
        Me.Label17.TabIndex = 32
        Me.Label17.Text = "Nro NFCE"
        '
        'txtTokenCSCAux3
        '
        Me.txtTokenCSCAux3.Location = New System.Drawing.Point(35, 265)
        Me.txtTokenCSCAux3.Name = "txtTokenCSCAux3"
        Me.txtTokenCSCAux3.Size = New System.Drawing.Size(173, 20)
        Me.txtTokenCSCAux3.TabIndex = 36
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label18.Location = New System.Drawing.Point(32, 91)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(65, 16)
        Me.Label18.TabIndex = 33
        Me.Label18.Text = "Nro Serie"
        '
        'Label19
        '
        Me.Label19.AutoSize = True
        Me.Label19.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label19.Location = New System.Drawing.Point(32, 194)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(63, 16)
        Me.Label19.TabIndex = 35
        Me.Label19.Text = "ID Token"
        '
        'txtIdTokenAux3
        '
        Me.txtIdTokenAux3.Location = New System.Drawing.Point(35, 213)
        Me.txtIdTokenAux3.Name = "txtIdTokenAux3"
        Me.txtIdTokenAux3.Size = New System.Drawing.Size(173, 20)
        Me.txtIdTokenAux3.TabIndex = 34
        '
        'txtCertificadoAux3
        '
        Me.txtCertificadoAux3.Location = New System.Drawing.Point(35, 55)
        Me.txtCertificadoAux3.Name = "txtCertificadoAux3"
        Me.txtCertificadoAux3.ReadOnly = True
        Me.txtCertificadoAux3.Size = New System.Drawing.Size(381, 20)
        Me.txtCertificadoAux3.TabIndex = 21
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.Location = New System.Drawing.Point(32, 34)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(113, 16)
        Me.Label15.TabIndex = 22
        Me.Label15.Text = "Certificado Digital"
        '
        'btnSelCertificaAuxiliar3
        '
        Me.btnSelCertificaAuxiliar3.BackColor = System.Drawing.Color.Khaki
        Me.btnSelCertificaAuxiliar3.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSelCertificaAuxiliar3.Location = New System.Drawing.Point(441, 48)
        Me.btnSelCertificaAuxiliar3.Name = "btnSelCertificaAuxiliar3"
        Me.btnSelCertificaAuxiliar3.Size = New System.Drawing.Size(104, 33)
        Me.btnSelCertificaAuxiliar3.TabIndex = 23
        Me.btnSelCertificaAuxiliar3.Text = "Selecionar"
        Me.btnSelCertificaAuxiliar3.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label20.Location = New System.Drawing.Point(220, 245)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(297, 35)
        Me.Label20.TabIndex = 25
        Me.Label20.Text = "* Esta opção continuara emitindo o NFCe porem nao sera impresso, sendo necessario" & _
            " reimprimir o cupom ou envia-lo por email."
        '
        'frmConfiguracao
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(618, 606)
        Me.Controls.Add(Me.btnSalvar)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.lblrazao)
        Me.Name = "frmConfiguracao"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Configuração"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblrazao As System.Windows.Forms.Label
    Friend WithEvents txtCertificado As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents btnSelecionar As System.Windows.Forms.Button
    Friend WithEvents txtSerie As System.Windows.Forms.TextBox
    Friend WithEvents txtNroNFce As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents ckHabilitaNFCe As System.Windows.Forms.CheckBox
    Friend WithEvents btnSalvar As System.Windows.Forms.Button
    Friend WithEvents cmbAmbiente As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtIdToken As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtTokenCSC As System.Windows.Forms.TextBox
    Friend WithEvents cmbTempoEspera As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmbEmissao As System.Windows.Forms.ComboBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents txtCertificadoAux As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents btnSelecionarAux As System.Windows.Forms.Button
    Friend WithEvents txtSerieAux As System.Windows.Forms.TextBox
    Friend WithEvents txtNroNfceAux As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtTokenCSCAux As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents txtIdTokenAux As System.Windows.Forms.TextBox
    Friend WithEvents ckEnvioXml As System.Windows.Forms.CheckBox
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents txtCertificadoAux3 As System.Windows.Forms.TextBox
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents btnSelCertificaAuxiliar3 As System.Windows.Forms.Button
    Friend WithEvents txtSerieAux3 As System.Windows.Forms.TextBox
    Friend WithEvents txtNroNfceAux3 As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents txtTokenCSCAux3 As System.Windows.Forms.TextBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents txtIdTokenAux3 As System.Windows.Forms.TextBox
    Friend WithEvents btnCadLojaAux2 As System.Windows.Forms.Button
    Friend WithEvents btnCadLojaaux3 As System.Windows.Forms.Button
    Friend WithEvents chkEmailNFCe As System.Windows.Forms.CheckBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
End Class
