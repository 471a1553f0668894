Imports System.Data.Common
Imports System.Globalization
Imports System.Reflection

Public Module funcoes

    ''' <summary>
    ''' Nova conexão com o banco da string "taltatix" do App.config do programa.
    ''' </summary>
    Public Function Conexao() As MySqlConnection
        Return New MySqlConnection(System.Configuration.ConfigurationManager.ConnectionStrings("taltatix").ConnectionString)
    End Function

    ''' <summary>
    ''' Monta um comando com os parâmetros dados em pares nome, valor.
    ''' </summary>
    Public Function Comando(con As MySqlConnection, sql As String, ParamArray parametros As Object()) As MySqlCommand
        Dim cmd As New MySqlCommand(sql, con)
        For p = 0 To parametros.Length - 1 Step 2
            cmd.Parameters.AddWithValue(parametros(p), If(parametros(p + 1), DBNull.Value))
        Next
        Return cmd
    End Function

    ''' <summary>
    ''' Preenche um objeto com as colunas da linha atual cujo nome é o de uma propriedade.
    ''' </summary>
    Public Function Preencher(Of T As New)(r As DbDataReader) As T
        Dim obj As New T
        For c = 0 To r.FieldCount - 1
            Dim prop = GetType(T).GetProperty(r.GetName(c), BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.IgnoreCase)
            If prop IsNot Nothing AndAlso Not r.IsDBNull(c) Then
                prop.SetValue(obj, Convert.ChangeType(r.GetValue(c), prop.PropertyType, CultureInfo.InvariantCulture))
            End If
        Next
        Return obj
    End Function

    ''' <summary>
    ''' Lista os objetos de uma consulta.
    ''' </summary>
    Public Function Listar(Of T As New)(sql As String, ParamArray parametros As Object()) As List(Of T)
        Dim lista As New List(Of T)
        Using con = Conexao()
            con.Open()
            Using r = Comando(con, sql, parametros).ExecuteReader()
                While r.Read()
                    lista.Add(Preencher(Of T)(r))
                End While
            End Using
        End Using
        Return lista
    End Function

    ''' <summary>
    ''' Executa um comando e devolve o número de linhas afetadas.
    ''' </summary>
    Public Function Executar(sql As String, ParamArray parametros As Object()) As Integer
        Using con = Conexao()
            con.Open()
            Return Comando(con, sql, parametros).ExecuteNonQuery()
        End Using
    End Function

    ''' <summary>
    ''' Completa texto até o tamanho com o caractere, à esquerda ("L") ou à direita; um texto
    ''' maior fica com os últimos caracteres (à esquerda) ou os primeiros.
    ''' </summary>
    Public Function completa(texto As Object, caractere As Char, tamanho As Integer, lado As String) As String
        Dim s As String = CStr(texto)
        If lado = "L" Then
            s = s.PadLeft(tamanho, caractere)
            Return s.Substring(s.Length - tamanho)
        End If
        Return s.PadRight(tamanho, caractere).Substring(0, tamanho)
    End Function

    ''' <summary>
    ''' Só os dígitos do texto: "12.345.678/0001-90" dá "12345678000190".
    ''' </summary>
    Public Function soNro(texto As String) As String
        Return New String(If(texto, "").Where(Function(c) Char.IsDigit(c)).ToArray())
    End Function

    ''' <summary>
    ''' Número com as casas decimais e ponto como separador, como pede o xml: 12.5 dá "12.50".
    ''' </summary>
    Public Function mformatNum(valor As Decimal, casas As Integer) As String
        Return Math.Round(valor, casas, MidpointRounding.AwayFromZero).ToString("F" & casas, CultureInfo.InvariantCulture)
    End Function

    ''' <summary>
    ''' Corta as casas decimais além das pedidas, sem arredondar: 7.6059 com 2 casas dá 7.60.
    ''' </summary>
    Public Function truncar(valor As Decimal, casas As Integer) As Decimal
        Dim fator = CDec(10 ^ casas)
        Return Math.Truncate(valor * fator) / fator
    End Function

    ''' <summary>
    ''' Lê o xml no tipo dado com XmlSerializer.
    ''' </summary>
    Public Function Deserializar(xml As String, tipo As Type) As Object
        Dim serializador As New System.Xml.Serialization.XmlSerializer(tipo)
        Using leitor As New IO.StringReader(xml)
            Return serializador.Deserialize(leitor)
        End Using
    End Function

    Public Function DiretorioAplicativo() As String
        Return utilitarios.funcoes.DiretorioAplicativo()
    End Function

End Module
