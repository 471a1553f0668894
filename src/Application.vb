Imports System.Configuration
Imports System.Net.NetworkInformation

Namespace My
    ''' <summary>
    ''' Início do programa: antes de criar o frmPrincipal carrega o que os seus campos leem — a
    ''' empresa da máquina do App.config, o ECF, a configuração, as lojas, o MAC, o certificado e
    ''' os web services.
    ''' </summary>
    Partial Friend Class MyApplication
        Protected Overrides Sub OnCreateMainForm()
            CarregarGlobais()
            Me.MainForm = Global.NFCeTaltatix.frmPrincipal
        End Sub

        Friend Shared Sub CarregarGlobais()
            empresaGlobal = New BLL.empresaBLL().selecionaempresa(CInt(ConfigurationManager.AppSettings("nromaquina")))
            ecfGlobal = empresaGlobal.ecf
            configGlobal = New BLL.ConfigBLL().retornaConfig()
            lojaglobal = New BLL.lojaBLL().selecionaLoja()
            Mac = If(NetworkInterface.GetAllNetworkInterfaces().Select(Function(n) n.GetPhysicalAddress().ToString()).FirstOrDefault(Function(m) m.Trim("0"c).Length > 0), "")
            assinar = New AssinaturaDigital()
            assinar.SelecionarCertificado(empresaGlobal)
            WSNFCe = New WebServicesNFCe()
            BLL.ResolvedorFontes.Instalar()
        End Sub
    End Class
End Namespace
