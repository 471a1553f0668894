Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms

''' <summary>
''' Roda manipuladores das telas do programa respondendo e fechando as mensagens que elas mostram.
''' </summary>
Public Module Telas
    ''' <summary>
    ''' Carrega os globais do módulo pelo próprio início do programa (MyApplication.CarregarGlobais)
    ''' e devolve a empresa carregada (empresaGlobal).
    ''' </summary>
    Public Function CarregarGlobais() As empresaType
        ' The lookups go through the assembly that holds frmPrincipal. A type or member name that
        ' does not match makes reflection return Nothing, and the next call then fails with a null
        ' reference.
        Dim programa = GetType(NFCeTaltatix.frmPrincipal).Assembly
        ' The target is Nothing because the routine is static and takes no parameters. It must run
        ' before the field read below, because that read takes whatever value the routine has
        ' stored.
        programa.GetType("NFCeTaltatix.My.MyApplication").GetMethod("CarregarGlobais", BindingFlags.NonPublic Or BindingFlags.Static).Invoke(Nothing, Nothing)
        Return programa.GetType("NFCeTaltatix.ModuleNFCe").GetField("empresaGlobal").GetValue(Nothing)
    End Function

    ''' <summary>
    ''' Roda o manipulador (privado) da tela e devolve o texto das mensagens que ele mostrou; com
    ''' ate, segue respondendo as mensagens (também as de outras threads) até que ate() seja verdade.
    ''' </summary>
    Public Function Clicar(tela As Object, metodo As String, Optional respostas As String() = Nothing, Optional args As Object() = Nothing, Optional ate As Func(Of Boolean) = Nothing) As List(Of String)
        ' vistas keeps the dialog texts in the order they were seen. fila hands out answers first
        ' in, first out, one per input dialog, so the answers must be listed in the order the
        ' screens ask for them.
        Dim vistas As New List(Of String), fila As New Queue(Of String)(If(respostas, {}))
        ' A Windows Forms timer ticks on the UI thread, so it only fires while messages are
        ' pumped, for example inside a modal ShowDialog in the handler or in the DoEvents loop
        ' below.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   ' A form counts as new when it is visible, is not the screen
                                   ' under test and has an empty Tag. Setting Tag keeps later
                                   ' ticks from handling it again. ToList takes a snapshot,
                                   ' because closing forms changes OpenForms.
                                   For Each f In Application.OpenForms.Cast(Of Form).Where(Function(x) x.Visible AndAlso x IsNot tela AndAlso x.Tag Is Nothing).ToList()
                                       f.Tag = "vista"
                                       Dim texto = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       Dim caixa = Todos(f).OfType(Of TextBox).FirstOrDefault()
                                       vistas.Add(If(texto IsNot Nothing, CStr(texto.GetValue(f)), Todos(f).OfType(Of Label).First().Text))
                                       ' Only forms that are not message boxes and have a TextBox
                                       ' use up an answer. Message boxes, and input forms when the
                                       ' queue is empty, get Nothing and are just closed.
                                       Dim resposta = If(texto Is Nothing AndAlso caixa IsNot Nothing AndAlso fila.Count > 0, fila.Dequeue(), Nothing)
                                       ' BeginInvoke runs the close or the click after the tick
                                       ' returns, inside the form's own message loop.
                                       f.BeginInvoke(Sub()
                                                         If resposta Is Nothing Then
                                                             f.Close()
                                                         Else
                                                             caixa.Text = resposta
                                                             ' The button is found by its text, so a form without
                                                             ' an "OK" button makes First throw.
                                                             Todos(f).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                                                         End If
                                                     End Sub)
                                   Next
                               End Sub
        timer.Start()
        Try
            ' When args is omitted, the defaults (Nothing, EventArgs.Empty) fit the usual (sender,
            ' e) event handler signature.
            tela.GetType().GetMethod(metodo, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(tela, If(args, {Nothing, EventArgs.Empty}))
            ' When ate is given, messages keep being pumped every 50 ms so that dialogs raised
            ' later are still answered. When ate is Nothing, the function returns as soon as the
            ' handler does.
            While ate IsNot Nothing AndAlso Not ate()
                Application.DoEvents()
                Threading.Thread.Sleep(50)
            End While
        Catch ex As TargetInvocationException
            ' The test sees the handler's own exception instead of the reflection wrapper.
            Throw ex.InnerException
        Finally
            ' Stopping the timer in Finally keeps it from answering dialogs in later code even
            ' when the handler throws.
            timer.Stop()
        End Try
        Return vistas
    End Function

    Public Function Todos(c As Control) As IEnumerable(Of Control)
        ' The walk is recursive and depth first, and each control comes before its children: a
        ' panel, then the TextBox inside it, then the panel's next sibling.
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) {x}.Concat(Todos(x)))
    End Function

    Public Function Campo(tela As Object, nome As String) As Object
        ' Only a property is read, public or not; a field of that name is not found and gives a
        ' null reference.
        Return tela.GetType().GetProperty(nome, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(tela)
    End Function

End Module
