<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmrelatorioXML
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
        Me.btnGerar = New System.Windows.Forms.Button()
        Me.txtCaminho = New System.Windows.Forms.TextBox()
        Me.btnSelecionarPasta = New System.Windows.Forms.Button()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.btnCorrigeXML = New System.Windows.Forms.Button()
        Me.chkInsereXML = New System.Windows.Forms.CheckBox()
        Me.progressbar = New System.Windows.Forms.ProgressBar()
        Me.backXML = New System.ComponentModel.BackgroundWorker()
        Me.chkemContingencia = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'btnGerar
        '
        Me.btnGerar.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.btnGerar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGerar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGerar.ForeColor = System.Drawing.Color.Black
        Me.btnGerar.Location = New System.Drawing.Point(180, 120)
        Me.btnGerar.Name = "btnGerar"
        Me.btnGerar.Size = New System.Drawing.Size(214, 38)
        Me.btnGerar.TabIndex = 22
        Me.btnGerar.Text = "Gerar"
        Me.btnGerar.UseVisualStyleBackColor = False
        '
        'txtCaminho
        '
        Me.txtCaminho.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtCaminho.Location = New System.Drawing.Point(8, 30)
        Me.txtCaminho.Name = "txtCaminho"
        Me.txtCaminho.Size = New System.Drawing.Size(315, 24)
        Me.txtCaminho.TabIndex = 24
        '
        'btnSelecionarPasta
        '
        Me.btnSelecionarPasta.Location = New System.Drawing.Point(326, 30)
        Me.btnSelecionarPasta.Name = "btnSelecionarPasta"
        Me.btnSelecionarPasta.Size = New System.Drawing.Size(75, 24)
        Me.btnSelecionarPasta.TabIndex = 25
        Me.btnSelecionarPasta.Text = "Selecionar pasta"
        Me.btnSelecionarPasta.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(9, 12)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(122, 13)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "Local arquivos enviados"
        '
        'btnCorrigeXML
        '
        Me.btnCorrigeXML.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.btnCorrigeXML.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnCorrigeXML.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCorrigeXML.ForeColor = System.Drawing.Color.Black
        Me.btnCorrigeXML.Location = New System.Drawing.Point(180, 76)
        Me.btnCorrigeXML.Name = "btnCorrigeXML"
        Me.btnCorrigeXML.Size = New System.Drawing.Size(214, 38)
        Me.btnCorrigeXML.TabIndex = 27
        Me.btnCorrigeXML.Text = "Corrigir XML - Vendas"
        Me.btnCorrigeXML.UseVisualStyleBackColor = False
        '
        'chkInsereXML
        '
        Me.chkInsereXML.AutoSize = True
        Me.chkInsereXML.Location = New System.Drawing.Point(27, 76)
        Me.chkInsereXML.Name = "chkInsereXML"
        Me.chkInsereXML.Size = New System.Drawing.Size(117, 17)
        Me.chkInsereXML.TabIndex = 29
        Me.chkInsereXML.Text = "Habilita Inserir XML"
        Me.chkInsereXML.UseVisualStyleBackColor = True
        '
        'progressbar
        '
        Me.progressbar.Location = New System.Drawing.Point(8, 169)
        Me.progressbar.Name = "progressbar"
        Me.progressbar.Size = New System.Drawing.Size(386, 35)
        Me.progressbar.TabIndex = 30
        '
        'backXML
        '
        Me.backXML.WorkerReportsProgress = True
        '
        'chkemContingencia
        '
        Me.chkemContingencia.AutoSize = True
        Me.chkemContingencia.Location = New System.Drawing.Point(27, 99)
        Me.chkemContingencia.Name = "chkemContingencia"
        Me.chkemContingencia.Size = New System.Drawing.Size(146, 17)
        Me.chkemContingencia.TabIndex = 31
        Me.chkemContingencia.Text = "Corrigir Em Contingencias"
        Me.chkemContingencia.UseVisualStyleBackColor = True
        '
        'frmrelatorioXML
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(406, 211)
        Me.Controls.Add(Me.chkemContingencia)
        Me.Controls.Add(Me.progressbar)
        Me.Controls.Add(Me.chkInsereXML)
        Me.Controls.Add(Me.btnCorrigeXML)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.btnSelecionarPasta)
        Me.Controls.Add(Me.txtCaminho)
        Me.Controls.Add(Me.btnGerar)
        Me.Name = "frmrelatorioXML"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Relatório XML"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents btnGerar As Button
    Friend WithEvents txtCaminho As System.Windows.Forms.TextBox
    Friend WithEvents btnSelecionarPasta As System.Windows.Forms.Button
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents FolderBrowserDialog1 As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents btnCorrigeXML As Button
    Friend WithEvents chkInsereXML As CheckBox
    Friend WithEvents progressbar As ProgressBar
    Friend WithEvents backXML As System.ComponentModel.BackgroundWorker
    Friend WithEvents chkemContingencia As CheckBox
End Class
