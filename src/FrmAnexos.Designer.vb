<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmAnexos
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

    'OBSERVAÇÃO: O procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DgvAnexos = New System.Windows.Forms.DataGridView()
        Me.btnVisualizar = New System.Windows.Forms.Button()
        Me.Data = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Serie = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.NumNfce = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CNPJ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Feito = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Arquivo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Caminho = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DgvAnexos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DgvAnexos
        '
        Me.DgvAnexos.AllowUserToAddRows = False
        Me.DgvAnexos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DgvAnexos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Data, Me.Serie, Me.NumNfce, Me.CNPJ, Me.Feito, Me.Arquivo, Me.Caminho})
        Me.DgvAnexos.Location = New System.Drawing.Point(12, 33)
        Me.DgvAnexos.MultiSelect = False
        Me.DgvAnexos.Name = "DgvAnexos"
        Me.DgvAnexos.RowHeadersVisible = False
        Me.DgvAnexos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DgvAnexos.Size = New System.Drawing.Size(529, 415)
        Me.DgvAnexos.TabIndex = 0
        '
        'btnVisualizar
        '
        Me.btnVisualizar.BackColor = System.Drawing.Color.DarkSeaGreen
        Me.btnVisualizar.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnVisualizar.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnVisualizar.ForeColor = System.Drawing.Color.Black
        Me.btnVisualizar.Location = New System.Drawing.Point(161, 466)
        Me.btnVisualizar.Name = "btnVisualizar"
        Me.btnVisualizar.Size = New System.Drawing.Size(214, 38)
        Me.btnVisualizar.TabIndex = 7
        Me.btnVisualizar.Text = "Visualizar Anexo"
        Me.btnVisualizar.UseVisualStyleBackColor = False
        '
        'Data
        '
        Me.Data.HeaderText = "Data"
        Me.Data.Name = "Data"
        Me.Data.ReadOnly = True
        '
        'Serie
        '
        Me.Serie.HeaderText = "Serie"
        Me.Serie.Name = "Serie"
        Me.Serie.ReadOnly = True
        '
        'NumNfce
        '
        Me.NumNfce.HeaderText = "NumNfce"
        Me.NumNfce.Name = "NumNfce"
        Me.NumNfce.ReadOnly = True
        '
        'CNPJ
        '
        Me.CNPJ.HeaderText = "CNPJ"
        Me.CNPJ.Name = "CNPJ"
        Me.CNPJ.ReadOnly = True
        '
        'Feito
        '
        Me.Feito.HeaderText = "Feito"
        Me.Feito.Name = "Feito"
        Me.Feito.ReadOnly = True
        '
        'Arquivo
        '
        Me.Arquivo.HeaderText = "Arquivo"
        Me.Arquivo.Name = "Arquivo"
        Me.Arquivo.ReadOnly = True
        Me.Arquivo.Visible = False
        '
        'Caminho
        '
        Me.Caminho.HeaderText = "Caminho"
        Me.Caminho.Name = "Caminho"
        Me.Caminho.ReadOnly = True
        Me.Caminho.Visible = False
        '
        'FrmAnexos
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(553, 523)
        Me.Controls.Add(Me.btnVisualizar)
        Me.Controls.Add(Me.DgvAnexos)
        Me.Name = "FrmAnexos"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Anexos Troca de CNPJ"
        CType(Me.DgvAnexos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DgvAnexos As DataGridView
    Friend WithEvents btnVisualizar As Button
    Friend WithEvents Data As DataGridViewTextBoxColumn
    Friend WithEvents Serie As DataGridViewTextBoxColumn
    Friend WithEvents NumNfce As DataGridViewTextBoxColumn
    Friend WithEvents CNPJ As DataGridViewTextBoxColumn
    Friend WithEvents Feito As DataGridViewTextBoxColumn
    Friend WithEvents Arquivo As DataGridViewTextBoxColumn
    Friend WithEvents Caminho As DataGridViewTextBoxColumn
End Class
