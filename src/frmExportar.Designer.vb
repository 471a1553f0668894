<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmExportar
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
        Me.txtPath = New System.Windows.Forms.TextBox()
        Me.btnPath = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.btnGerarArquivos = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.progressBar = New System.Windows.Forms.ProgressBar()
        Me.txtDataInicial = New System.Windows.Forms.MaskedTextBox()
        Me.txtDataFinal = New System.Windows.Forms.MaskedTextBox()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.cmbNroSerie = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.separaporpasta = New System.Windows.Forms.CheckBox()
        Me.BackgroundWorker2 = New System.ComponentModel.BackgroundWorker()
        Me.separaCnpj = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'txtPath
        '
        Me.txtPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtPath.Location = New System.Drawing.Point(45, 137)
        Me.txtPath.Name = "txtPath"
        Me.txtPath.Size = New System.Drawing.Size(438, 26)
        Me.txtPath.TabIndex = 4
        '
        'btnPath
        '
        Me.btnPath.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnPath.Location = New System.Drawing.Point(511, 134)
        Me.btnPath.Name = "btnPath"
        Me.btnPath.Size = New System.Drawing.Size(84, 31)
        Me.btnPath.TabIndex = 5
        Me.btnPath.Text = "..."
        Me.btnPath.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.btnPath.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(45, 118)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Pasta de destino"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(45, 47)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(59, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Data inicial"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(196, 47)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(52, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Data final"
        '
        'btnGerarArquivos
        '
        Me.btnGerarArquivos.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.btnGerarArquivos.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnGerarArquivos.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGerarArquivos.ForeColor = System.Drawing.Color.Black
        Me.btnGerarArquivos.Location = New System.Drawing.Point(381, 213)
        Me.btnGerarArquivos.Name = "btnGerarArquivos"
        Me.btnGerarArquivos.Size = New System.Drawing.Size(214, 38)
        Me.btnGerarArquivos.TabIndex = 6
        Me.btnGerarArquivos.Text = "Gerar arquivos"
        Me.btnGerarArquivos.UseVisualStyleBackColor = False
        '
        'progressBar
        '
        Me.progressBar.BackColor = System.Drawing.Color.WhiteSmoke
        Me.progressBar.ForeColor = System.Drawing.Color.Green
        Me.progressBar.Location = New System.Drawing.Point(48, 223)
        Me.progressBar.Name = "progressBar"
        Me.progressBar.Size = New System.Drawing.Size(299, 23)
        Me.progressBar.Step = 1
        Me.progressBar.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.progressBar.TabIndex = 11
        '
        'txtDataInicial
        '
        Me.txtDataInicial.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataInicial.Location = New System.Drawing.Point(48, 65)
        Me.txtDataInicial.Mask = "00/00/0000"
        Me.txtDataInicial.Name = "txtDataInicial"
        Me.txtDataInicial.Size = New System.Drawing.Size(124, 26)
        Me.txtDataInicial.TabIndex = 1
        Me.txtDataInicial.ValidatingType = GetType(Date)
        '
        'txtDataFinal
        '
        Me.txtDataFinal.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtDataFinal.Location = New System.Drawing.Point(199, 65)
        Me.txtDataFinal.Mask = "00/00/0000"
        Me.txtDataFinal.Name = "txtDataFinal"
        Me.txtDataFinal.Size = New System.Drawing.Size(124, 26)
        Me.txtDataFinal.TabIndex = 2
        Me.txtDataFinal.ValidatingType = GetType(Date)
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        '
        'cmbNroSerie
        '
        Me.cmbNroSerie.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbNroSerie.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbNroSerie.FormattingEnabled = True
        Me.cmbNroSerie.Location = New System.Drawing.Point(362, 63)
        Me.cmbNroSerie.Name = "cmbNroSerie"
        Me.cmbNroSerie.Size = New System.Drawing.Size(233, 28)
        Me.cmbNroSerie.TabIndex = 12
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(359, 47)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(31, 13)
        Me.Label4.TabIndex = 13
        Me.Label4.Text = "Serie"
        '
        'separaporpasta
        '
        Me.separaporpasta.AutoSize = True
        Me.separaporpasta.Location = New System.Drawing.Point(48, 187)
        Me.separaporpasta.Name = "separaporpasta"
        Me.separaporpasta.Size = New System.Drawing.Size(88, 17)
        Me.separaporpasta.TabIndex = 14
        Me.separaporpasta.Text = "Pasta por dia"
        Me.separaporpasta.UseVisualStyleBackColor = True
        '
        'separaCnpj
        '
        Me.separaCnpj.AutoSize = True
        Me.separaCnpj.Location = New System.Drawing.Point(142, 187)
        Me.separaCnpj.Name = "separaCnpj"
        Me.separaCnpj.Size = New System.Drawing.Size(87, 17)
        Me.separaCnpj.TabIndex = 15
        Me.separaCnpj.Text = "Separar Cnpj"
        Me.separaCnpj.UseVisualStyleBackColor = True
        '
        'frmExportar
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(641, 318)
        Me.Controls.Add(Me.separaCnpj)
        Me.Controls.Add(Me.separaporpasta)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.cmbNroSerie)
        Me.Controls.Add(Me.txtDataFinal)
        Me.Controls.Add(Me.txtDataInicial)
        Me.Controls.Add(Me.progressBar)
        Me.Controls.Add(Me.btnGerarArquivos)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnPath)
        Me.Controls.Add(Me.txtPath)
        Me.Name = "frmExportar"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Exportação de XMLs"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txtPath As TextBox
    Friend WithEvents btnPath As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents btnGerarArquivos As Button
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Friend WithEvents progressBar As ProgressBar
    Friend WithEvents txtDataInicial As MaskedTextBox
    Friend WithEvents txtDataFinal As MaskedTextBox
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents cmbNroSerie As ComboBox
    Friend WithEvents Label4 As Label
    Friend WithEvents separaporpasta As CheckBox
    Friend WithEvents BackgroundWorker2 As System.ComponentModel.BackgroundWorker
    Friend WithEvents separaCnpj As CheckBox
End Class
