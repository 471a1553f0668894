#!/bin/bash
# Instala o que falta e inicia os servidores e substitutos de que o programa e os testes precisam.
# Uso: source scripts/servicos.sh; depois chame as funções (ou scripts/iniciar.sh, que chama todas).
RAIZ="$(cd "$(dirname "${BASH_SOURCE[0]}")/.." && pwd)"
export MONO_IOMAP=all

instalar_pacotes() {
  local falta=""
  for p in mono-complete xvfb xauth mariadb-server cups printer-driver-cups-pdf poppler-utils fonts-dejavu-core openssl xdg-utils; do
    dpkg -s "$p" >/dev/null 2>&1 || falta="$falta $p"
  done
  if [ -n "$falta" ]; then
    apt-get update -qq && DEBIAN_FRONTEND=noninteractive apt-get install -y -qq $falta >/dev/null
  fi
}

# MariaDB em 127.0.0.1:3306; cria o banco (nome em $1) a partir de db/schema.sql se ainda não existe.
iniciar_banco() {
  local banco="${1:-taltatix}"
  if ! mysqladmin ping --silent 2>/dev/null; then
    mkdir -p /run/mysqld && chown mysql:mysql /run/mysqld
    (mysqld_safe --user=mysql --bind-address=127.0.0.1 --port=3306 >/dev/null 2>&1 &)
    for _ in $(seq 60); do mysqladmin ping --silent 2>/dev/null && break; sleep 1; done
  fi
  mysql -e "CREATE USER IF NOT EXISTS 'taltatix'@'127.0.0.1' IDENTIFIED BY 'taltatix';
            CREATE USER IF NOT EXISTS 'taltatix'@'localhost' IDENTIFIED BY 'taltatix';
            GRANT ALL ON \`taltatix%\`.* TO 'taltatix'@'127.0.0.1'; GRANT ALL ON \`taltatix%\`.* TO 'taltatix'@'localhost';"
  if ! mysql -e "USE $banco" 2>/dev/null; then
    mysql -e "CREATE DATABASE $banco CHARACTER SET utf8mb4" && mysql "$banco" < "$RAIZ/db/schema.sql"
    return 10
  fi
}

# Xvfb quando não há tela.
iniciar_tela() {
  if [ -z "${DISPLAY:-}" ]; then
    export DISPLAY=:77
    pgrep -f "Xvfb :77" >/dev/null || (Xvfb :77 -screen 0 1280x1024x24 >/dev/null 2>&1 &)
    sleep 1
  fi
}

# CUPS com a impressora virtual "PDF" (cups-pdf): cada impressão vira um PDF em $HOME/PDF.
iniciar_impressora() {
  pgrep -x cupsd >/dev/null || cupsd
  for _ in $(seq 30); do lpstat -r 2>/dev/null | grep -q "is running" && break; sleep 0.5; done
  lpstat -p PDF >/dev/null 2>&1 || lpadmin -p PDF -v cups-pdf:/ -E -P /usr/share/ppd/cups-pdf/CUPS-PDF_opt.ppd 2>/dev/null
}

compilar() {
  dotnet build "$RAIZ/tests/tests.vbproj" -v q -nologo | grep -E "error|Warn|Elapsed" || true
  dotnet build "$RAIZ/tests/tests.vbproj" -v q -nologo >/dev/null
}

PASTA_PROGRAMA="$RAIZ/src/bin/Debug/net48"

# Pastas que o programa usa com outro nome (\NFCE\..., C:\taltatix): o Windows não diferencia
# maiúsculas nem tem letras de unidade aqui; links ligam os nomes às pastas de criaDiretorios.
preparar_pastas() {
  local p="$1"
  mkdir -p "$p/nfce/envio/qrcode" "$p/nfce/envio/concretizadas" "$p/nfce/envio/recibo" "$p/nfce/cancelamento" \
           "$p/nfce/inutilizacao" "$p/nfce/PDF" "$p/C:/taltatix"
  ln -sfn nfce "$p/NFCE"; ln -sfn cancelamento "$p/nfce/CANCELAMENTO"; ln -sfn inutilizacao "$p/nfce/INUTILIZACAO"
  ln -sfn C: "$p/c:"
}

# Substitutos da SEFAZ (127.0.0.1:8090) e do SMTP (127.0.0.1:2525, mensagens em stubs/smtp/caixa),
# a impressora PDF do CUPS e o certificado de teste.
iniciar_substitutos() {
  pgrep -f "sefaz.exe 8090" >/dev/null || (mono "$RAIZ/stubs/sefaz/bin/Debug/net48/sefaz.exe" 8090 "$RAIZ/stubs/sefaz/estado.xml" >/tmp/sefaz.log 2>&1 &)
  pgrep -f "smtp.exe 2525" >/dev/null || (mono "$RAIZ/stubs/smtp/bin/Debug/net48/smtp.exe" 2525 "$RAIZ/stubs/smtp/caixa" >/tmp/smtp.log 2>&1 &)
  iniciar_impressora
  bash "$RAIZ/scripts/certificado.sh"
}
