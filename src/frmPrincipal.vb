' Declares part of the main window form: the controls it wires with WithEvents (grids, buttons,
' menu items, a Windows Forms timer) and the form-level state the rest of the class shares. That
' state includes business-layer objects, four Thread references and Boolean flags. The constructor
' builds the controls through InitializeComponent. Dispose releases the component container, and
' the base class cleanup still runs if that release throws.
Imports NFCeTaltatix.ModuleNFCe
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPrincipal
    Inherits System.Windows.Forms.Form

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses in the class bind to these controls, and assigning a new
    ''' instance to one of these fields moves its handlers to the new object.
    ''' </summary>
    Friend WithEvents ExportarXmlsToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnCorrigir As Button
    Friend WithEvents TabPage4 As TabPage
    Friend WithEvents DataGridPafECF As DataGridView
    Friend WithEvents DataGridViewTextBoxColumn2 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn5 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn6 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn7 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn8 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn9 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn10 As DataGridViewTextBoxColumn
    Friend WithEvents IdEcfImprimir As DataGridViewTextBoxColumn
    Friend WithEvents IdEstoqueMensal As DataGridViewTextBoxColumn
    Friend WithEvents lblTipoemissao As Label
    Friend WithEvents ConferênciaXMLToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents NúmeroAusenteToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ContadorNFCEToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents GerarChaveToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ckSelecionarTodosPendentes As CheckBox
    ''' <summary>
    ''' A Windows Forms timer raises Tick on the UI thread, so its handlers can update controls
    ''' without marshalling.
    ''' </summary>
    Friend WithEvents TimerPafEcf As System.Windows.Forms.Timer
    Friend WithEvents Label10 As Label
    Friend WithEvents cbxCnpj As ComboBox
    Friend WithEvents idnfce As DataGridViewTextBoxColumn
    Friend WithEvents numnfce As DataGridViewTextBoxColumn
    Friend WithEvents serie As DataGridViewTextBoxColumn
    Friend WithEvents data As DataGridViewTextBoxColumn
    Friend WithEvents valor As DataGridViewTextBoxColumn
    Friend WithEvents chave As DataGridViewTextBoxColumn
    Friend WithEvents protocolo As DataGridViewTextBoxColumn
    Friend WithEvents selecionar As DataGridViewCheckBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As DataGridViewTextBoxColumn
    Friend WithEvents id As DataGridViewTextBoxColumn
    Friend WithEvents udata_entrega As DataGridViewTextBoxColumn
    Friend WithEvents tipo As DataGridViewTextBoxColumn
    Friend WithEvents nro As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn3 As DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn4 As DataGridViewTextBoxColumn
    Friend WithEvents Informacoes As DataGridViewTextBoxColumn
    Friend WithEvents cnpj As DataGridViewTextBoxColumn
    Friend WithEvents btnreimpcan As Button
    Friend WithEvents cbrelatorioXML As ToolStripMenuItem
    Friend WithEvents Button1 As Button
    Friend WithEvents AnexosTrocaCNPJToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents btnRemover As Button

    Dim empresaBLL As New BLL.empresaBLL
    Dim configBLL As New BLL.ConfigBLL
    ''' <summary>
    ''' Field initializers run before the body of New, so empresaGlobal is read when the form is
    ''' constructed, and that value is what NFCeBLL receives.
    ''' </summary>
    Dim nfBLL As New BLL.NFCeBLL(empresaGlobal)
    ''' <summary>
    ''' This has no initializer and stays Nothing until other code assigns it.
    ''' </summary>
    Dim ECFImprimir As BLL.ECFImprimirBLL
    ''' <summary>
    ''' These four threads are only declared here and stay Nothing until other code creates and
    ''' starts them.
    ''' </summary>
    Dim threadContingencia As Thread
    Dim te As Thread
    Dim threadInutilizacao As Thread
    Dim threadPaf As Thread
    ''' <summary>
    ''' Only emExecucao starts as True, while the other flags start as False.
    ''' </summary>
    Dim emExecucao As Boolean = True
    Dim emInutilizacao As Boolean = False
    Dim habilitaLog As Boolean = False
    Dim emOperacao As Boolean = False
    Dim cnpjInutilizacaoSelecionado As String = ""

    ''' <summary>
    ''' InitializeComponent must run before any code touches the controls, because the WithEvents
    ''' fields are Nothing until it creates them.
    ''' </summary>
    Public Sub New()
        ' Esta chamada é exigida pelo designer.
        InitializeComponent()

        ' Adicione qualquer inicialização após a chamada InitializeComponent().

    End Sub

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
