#!/bin/bash
# Comando de início: servidores e substitutos, banco (semeado pelo substituto do PDV quando vazio),
# certificado de teste, pastas do programa, e o programa sob mono (Xvfb quando não há tela).
set -e
source "$(dirname "$0")/servicos.sh"
instalar_pacotes
compilar
iniciar_banco taltatix || true
mysql -N -e "SELECT COUNT(*) FROM taltatix.empresa" | grep -q '^0$' && bash "$RAIZ/stubs/seed.sh" taltatix "$PASTA_PROGRAMA"
iniciar_substitutos
preparar_pastas "$PASTA_PROGRAMA"
iniciar_tela
cd "$PASTA_PROGRAMA"
exec env LANG=pt_BR.UTF-8 mono NFCeTaltatix.exe
