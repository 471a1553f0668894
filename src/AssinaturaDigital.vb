' Signs an XML file in place with an X.509 certificate from the current user's personal store, and
' reports the outcome through public fields rather than exceptions. SelecionarCertificado must run
' first. It finds the certificate by the subject name saved on the company record, or asks the
' user to pick one, and leaves it in ocertificadoGlobal. Assinar then uses that certificate and
' its private key to add an enveloped signature beside one uniquely named element, and rewrites
' the file.
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography.X509Certificates
Imports System.Security.Cryptography.Xml
Imports System.Text
Imports System.Windows.Forms
Imports System.Xml
Imports BLL


Public Class AssinaturaDigital
    ''' <summary>
    ''' Outcome code of the last Assinar call: 0 success, -1 signing failure, 1 certificate or write
    ''' problem, 3 malformed XML, 4 missing tag or missing file, 5 tag not unique. Codes 1 and 4
    ''' each cover two cases, so only vResultadoString tells them apart.
    ''' </summary>
    Public vResultado As Integer
    Public vResultadoString As String
    Public vXMLStringAssinado As String
    Public XmlDoc As XmlDocument
    ''' <summary>
    ''' Starts empty, so Assinar needs SelecionarCertificado to have replaced it first; otherwise
    ''' reading its key algorithm throws and Assinar ends with code 1.
    ''' </summary>
    Public ocertificadoGlobal As New X509Certificate2()
    Private empresaBLL As New empresaBLL

    ''' <summary>
    ''' pUri is an element name, not an id. The file is read whole and closed first, so it is free
    ''' for the later delete and rewrite.
    ''' </summary>
    Public Function Assinar(arquivo As String, pUri As String) As Boolean

        If IO.File.Exists(arquivo) Then
            Dim objStream As StreamReader
            objStream = File.OpenText(arquivo)
            Dim xml As String = objStream.ReadToEnd
            objStream.Close()
            Try

                ' Reads the key algorithm only as a check, before any parsing. A failure here
                ' reaches the outermost Catch with code 1.
                Dim k As String = ocertificadoGlobal.GetKeyAlgorithm.ToString

                ' Create a new XML document.
                Dim doc As XmlDocument = New XmlDocument

                ' Format the document to ignore white spaces.
                doc.PreserveWhitespace = False

                ' Load the passed XML file using it's name.
                Try
                    doc.LoadXml(xml)

                    ' Exactly one match is required, so the Id read below and the parent the
                    ' signature joins are unambiguous.
                    If doc.GetElementsByTagName(pUri).Count = 0 Then
                        vResultado = 4
                        vResultadoString = "A tag de assinatura " & pUri.Trim() & " não existe"
                        Return False
                    End If
                    If (doc.GetElementsByTagName(pUri).Count > 1) Then
                        vResultado = 5
                        vResultadoString = "A tag de assinatura " & pUri.Trim() & " não é unica"
                        Return False
                    End If

                    Try
                        ' Create a SignedXml object.
                        Dim signedXml As SignedXml = New SignedXml(doc)
                        signedXml.SigningKey = ocertificadoGlobal.PrivateKey
                        Dim reference As Reference = New Reference()

                        ' Only an attribute named exactly Id counts, and its value becomes a
                        ' same-document reference: Id="NFe123" gives Uri "#NFe123". Without one,
                        ' the empty Uri set below signs the whole document.
                        For Each att As XmlAttribute In doc.GetElementsByTagName(pUri).Item(0).Attributes
                            If att.Name = "Id" Then
                                reference.Uri = "#" & att.InnerText
                            End If
                        Next

                        ' Pega o URI vazio
                        If (reference.Uri Is Nothing) Then
                            reference.Uri = ""
                        End If

                        ' Add an enveloped transformation to the reference.
                        Dim env As XmlDsigEnvelopedSignatureTransform = New XmlDsigEnvelopedSignatureTransform()

                        ' The enveloped transform leaves the Signature element out of the digest
                        ' when it falls inside the referenced content, as with an empty Uri. C14N
                        ' then fixes the byte form that is hashed.
                        reference.AddTransform(env)

                        Dim c14 As XmlDsigC14NTransform = New XmlDsigC14NTransform()

                        reference.AddTransform(c14)
                        signedXml.AddReference(reference)
                        Dim keyInfo As KeyInfo = New KeyInfo()

                        keyInfo.AddClause(New KeyInfoX509Data(ocertificadoGlobal))
                        signedXml.KeyInfo = keyInfo

                        signedXml.ComputeSignature()

                        ' Create an XmlElement object to hold the signature.
                        Dim xmlDigitalSignature As XmlElement = signedXml.GetXml()
                        ' The signature is imported into doc and appended as the last child of the
                        ' signed element's parent, so it follows that element as a sibling.
                        doc.GetElementsByTagName(pUri).Item(0).ParentNode.AppendChild(doc.ImportNode(xmlDigitalSignature, True))

                        Try
                            ' Deletion errors are ignored. The original file is replaced only
                            ' now that the signature has been computed, so a refusal above
                            ' leaves it as it was.
                            IO.File.Delete(arquivo)
                        Catch ex As Exception

                        End Try

                        Try
                            ' IndexOf > 0 requires the text after the first character of the
                            ' upper-cased path. Those files are written as UTF-8 without a byte
                            ' order mark, while the rest use Encoding.UTF8, whose writer emits
                            ' one.
                            If arquivo.ToUpper().IndexOf("REDUCAOZ") > 0 Or arquivo.ToUpper().IndexOf("ESTOQUEMENSAL") > 0 Then
                                Dim utf8 As New System.Text.UTF8Encoding(False)
                                Using fs As New System.IO.FileStream(arquivo, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                                    Using x As New System.IO.StreamWriter(fs, utf8)
                                        ' The text written is the same tree that was signed.
                                        ' FileMode.Create truncates the file if the delete above
                                        ' failed.
                                        x.Write(doc.InnerXml)
                                    End Using
                                End Using

                            Else
                                Using fs As New System.IO.FileStream(arquivo, System.IO.FileMode.Create, System.IO.FileAccess.Write)
                                    Using x As New System.IO.StreamWriter(fs, Encoding.UTF8)
                                        x.Write(doc.InnerXml)
                                    End Using
                                End Using
                            End If


                        Catch ex As Exception
                            vResultado = 1
                            vResultadoString = "Erro ao escrever arquivo assinado. Detalhes: " & ex.Message
                            Return False
                        End Try

                        vResultado = 0
                        vResultadoString = "Assinatura realizada com sucesso"
                        Return True
                    Catch ex As Exception
                        ' Catches failures from setting the key through the append, e.g. a
                        ' certificate whose private key cannot be read.
                        vResultado = -1
                        vResultadoString = "VERIFIQUE O CERTIFICADO DIGITAL, não foi possivel assinar documento. " & vbCrLf & "Detalhes: " & ex.Message
                        Return False
                    End Try
                Catch ex As Exception
                    vResultado = 3
                    vResultadoString = "XML mal formado - " & ex.Message
                    Return False
                End Try
            Catch ex As Exception
                vResultado = 1
                vResultadoString = "Problema ao acessar o certificado digital" & ex.Message
                Return False
            End Try
        Else
            vResultado = 4
            vResultadoString = "Arquivo xml não encontrado. Arquivo: " & arquivo
            Return False
        End If

    End Function

    ''' <summary>
    ''' With certAuxiliar, the auxiliary subject name on empresa is read and updated instead of the
    ''' main one. Returns True only when a certificate ends up in ocertificadoGlobal, and shows
    ''' every failure in a message box.
    ''' </summary>
    Public Function SelecionarCertificado(empresa As Types.empresaType, Optional certAuxiliar As Boolean = False, Optional validaVencimento As Boolean = False) As Boolean
        Dim x509 As X509Certificate2
        Dim Certificados As X509Certificate2Collection = New X509Certificate2Collection()
        Dim foundcert As X509Certificate2Collection = New X509Certificate2Collection() ' Lista total de certificados validos
        Dim digitalsignig As X509Certificate2Collection = New X509Certificate2Collection() ' Lista temporaria com a quantidade expecifica para assinatura
        Dim foundcert2 As X509Certificate2Collection = New X509Certificate2Collection() ' Lista temporaria com a quantidade só um certificado ja assinado especifico para renderizar no painel de seleção
        Try


            Dim store As X509Store = New X509Store("MY", StoreLocation.CurrentUser)
            store.Open(OpenFlags.OpenExistingOnly)


            'Obtém os certificados presentes na coleção 


            Certificados = store.Certificates


            'Seleciona e obtém somente os certificados válidos encontrados 


            foundcert = Certificados.Find(X509FindType.FindByTimeValid, DateTime.Now, True)


            'Obtém somente os certificados que contém no campo uso da chave, assinatura digital 


            digitalsignig = Certificados.Find(X509FindType.FindByKeyUsage, X509KeyUsageFlags.DigitalSignature, True)

            ' / nao tem certificado selecionado
            If ((certAuxiliar = False And empresa.certificado.Trim = "") Or (certAuxiliar = True And empresa.certificadoAux.Trim = "")) Then

                ' Exibe um painel de seleção de certificados 


                foundcert2 = X509Certificate2UI.SelectFromCollection(digitalsignig, "Certificados Digitais disponíveis", "Selecione o certificado digital para uso no aplicativo", X509SelectionFlag.SingleSelection)


                ' The picker lists only certificates with the digital signature key usage.
                ' Cancelling returns an empty collection and leaves x509 Nothing.
                If (foundcert2.Count > 0) Then
                    x509 = foundcert2(0)
                End If
            Else

                ' The saved subject distinguished name is matched against the whole store. If
                ' nothing matches, the user is told and offered the same picker, and that choice
                ' replaces the saved name further down.
                foundcert2 = Certificados.Find(X509FindType.FindBySubjectDistinguishedName, IIf(certAuxiliar, empresa.certificadoAux, empresa.certificado), True)
                If foundcert2.Count = 0 Then
                    MsgBox("Certificado não encontrado", MsgBoxStyle.Exclamation)
                    foundcert2 = X509Certificate2UI.SelectFromCollection(digitalsignig, "Certificados Digitais disponíveis", "Selecione o certificado digital para uso no aplicativo", X509SelectionFlag.SingleSelection)
                    If (foundcert2.Count > 0) Then
                        x509 = foundcert2(0)
                    End If
                Else
                    x509 = foundcert2(0)
                End If
            End If
            If Not IsNothing(x509) Then

                If validaVencimento Then
                    Dim dataAgora As Date = Date.Now()
                    Dim dataExpira As Date = x509.NotAfter
                    ' DateDiff counts day boundaries from now to NotAfter, so a certificate
                    ' expiring five days ahead gives 5.
                    Dim dias As Long = DateDiff(DateInterval.Day, dataAgora, dataExpira)

                    ' Only 2 to 9 days give the expiry warning and 0 or fewer report expired.
                    ' Exactly 1, or 10 or more, show nothing.
                    If dias > 1 AndAlso dias < 10 Then
                        MsgBox("Certificado vence em: " & dias & " Dias")
                    Else
                        If dias = 0 Or dias < 0 Then
                            MsgBox("Certificado vencido !")
                        End If
                    End If

                End If


            End If


            If Not IsNothing(x509) Then

                If certAuxiliar Then
                    ' On every path that sets x509, foundcert2(0) is that same certificate. Saving
                    ' its subject name lets later calls find it without the picker.
                    empresa.certificadoAux = foundcert2(0).SubjectName.Name
                Else
                    empresa.certificado = foundcert2(0).SubjectName.Name
                End If

                ocertificadoGlobal = x509

                Return True

            Else

                MsgBox("Nenhum certificado foi selecionado.", MsgBoxStyle.Exclamation)

                Return False
            End If


        Catch ex As Exception
            MsgBox("Erro ao selecionar certificado. Detalhes: " & ex.Message)
            Return False
        End Try

    End Function


End Class
