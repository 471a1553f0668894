#!/bin/bash
# Compila tudo e roda os testes sob mono contra o MariaDB (banco taltatix_testes).
set -eo pipefail
source "$(dirname "$0")/servicos.sh"
instalar_pacotes
iniciar_banco taltatix_testes || true
iniciar_tela
iniciar_impressora
compilar
cd "$RAIZ/tests/bin/Debug/net48"
LANG=pt_BR.UTF-8 mono "$HOME/.nuget/packages/xunit.runner.console/2.9.3/tools/net48/xunit.console.exe" tests.dll -parallel none -noshadow | tee /tmp/xunit.out
linha=$(grep -E "^=== TEST EXECUTION SUMMARY ===" -A 3 /tmp/xunit.out | grep -oE "Total: [0-9]+, Errors: [0-9]+, Failed: [0-9]+, Skipped: [0-9]+" | tail -1)
total=$(echo "$linha" | sed -E 's/Total: ([0-9]+).*/\1/'); falhas=$(echo "$linha" | sed -E 's/.*Failed: ([0-9]+).*/\1/')
erros=$(echo "$linha" | sed -E 's/.*Errors: ([0-9]+).*/\1/'); pulados=$(echo "$linha" | sed -E 's/.*Skipped: ([0-9]+).*/\1/')
echo "$((total - falhas - pulados)) passed, $falhas failed, $pulados skipped"
[ "${total:-0}" -gt 0 ] && [ "$falhas" = 0 ] && [ "$erros" = 0 ]
