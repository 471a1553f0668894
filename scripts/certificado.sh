#!/bin/bash
# Certificado A1 de teste: autoassinado (openssl), assunto = empresa.certificado do substituto do PDV,
# importado com a chave privada no repositório "My" do usuário atual do Mono (certmgr). Idempotente.
set -e
ASSUNTO="${1:-CN=PADARIA PAO QUENTE LTDA:11222333000181}"
MONO_CFG="$HOME/.config/.mono"
if certmgr -list -c My 2>/dev/null | grep -qF "Subject Name:  $ASSUNTO" && [ -e "$MONO_CFG/certs/MY" ]; then exit 0; fi
TMP=$(mktemp -d); trap 'rm -rf "$TMP"' EXIT
# keyCertSign (e CA:TRUE, padrão do req -x509) porque o autoassinado é a própria raiz da sua cadeia.
openssl req -x509 -newkey rsa:2048 -nodes -sha256 -days 3650 -subj "/$ASSUNTO" -keyout "$TMP/chave.pem" -out "$TMP/cert.pem" \
  -addext "keyUsage=critical,digitalSignature,keyCertSign" 2>/dev/null
openssl pkcs12 -export -in "$TMP/cert.pem" -inkey "$TMP/chave.pem" -out "$TMP/cert.pfx" -passout pass:teste \
  -keypbe PBE-SHA1-3DES -certpbe PBE-SHA1-3DES -macalg sha1
certmgr -add -c -p teste My "$TMP/cert.pfx" >/dev/null
certmgr -importKey -p teste My "$TMP/cert.pfx" >/dev/null
# O programa abre "MY" (no Windows o nome não distingue maiúsculas; o Mono procura a pasta com esse nome).
ln -sfn My "$MONO_CFG/certs/MY"
# Find(..., validOnly:=True) só aceita cadeia confiável: o autoassinado vira raiz confiável do usuário no
# repositório que o Mono (BoringSSL) consulta, um PEM por certificado com o hash do assunto como nome.
mkdir -p "$MONO_CFG/new-certs/Trust"
cp "$TMP/cert.pem" "$MONO_CFG/new-certs/Trust/$(openssl x509 -in "$TMP/cert.pem" -hash -noout).0"
