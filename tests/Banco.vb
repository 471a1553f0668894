''' <summary>
''' Recria o banco de testes a partir de db/schema.sql e do substituto do PDV (stubs/seed.sh),
''' com os arquivos e as pastas do programa na pasta dos testes.
''' </summary>
Public Module Banco
    Public ReadOnly Raiz As String = IO.Path.GetFullPath(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    Public Sub Recriar()
        Shell("mysql -e 'DROP DATABASE IF EXISTS taltatix_testes; CREATE DATABASE taltatix_testes CHARACTER SET utf8mb4' && " &
              "mysql taltatix_testes < db/schema.sql && bash stubs/seed.sh taltatix_testes " & utilitarios.funcoes.DiretorioAplicativo() &
              " && source scripts/servicos.sh && preparar_pastas " & utilitarios.funcoes.DiretorioAplicativo())
    End Sub

    ''' <summary>
    ''' Roda um comando do bash na raiz do repositório e falha o teste se ele falhar.
    ''' </summary>
    Public Function Shell(comando As String) As String
        Dim p = Process.Start(New ProcessStartInfo("bash", "-c """ & comando.Replace("""", "\""") & """") With {
            .WorkingDirectory = Raiz, .UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
        Dim saida = p.StandardOutput.ReadToEnd() & p.StandardError.ReadToEnd()
        p.WaitForExit()
        If p.ExitCode <> 0 Then Throw New Exception(comando & ": " & saida)
        Return saida
    End Function

    Public Function Sql(comando As String) As String
        Return Shell("mysql -N taltatix_testes -e """ & comando.Replace("""", "\""") & """").Trim()
    End Function
End Module
