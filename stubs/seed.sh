#!/bin/bash
# Substituto do ponto de venda: grava empresa, configuração, lojas, produtos, vendas, entregas e
# NFC-e pendentes como o PDV faria, e os arquivos do Bloco X que o software do ECF deixaria.
# Uso: stubs/seed.sh BANCO PASTA_DO_PROGRAMA
set -e
BANCO="${1:-taltatix}"
PASTA="${2:-$(cd "$(dirname "$0")/.." && pwd)/src/bin/Debug/net48}"
mkdir -p "$PASTA/reducaoz/Recibo" "$PASTA/estoquemensal"
ONTEM=$(date -d yesterday +%d%m%Y)
cat > "$PASTA/reducaoz/RZ-$ONTEM.xml" <<XML
<?xml version="1.0" encoding="utf-8"?><ReducaoZ Versao="1.0"><Mensagem><Ecf><DadosReducaoZ><DataReferencia>$(date -d yesterday +%Y-%m-%d)</DataReferencia><CRZ>15</CRZ><COO>1234</COO><VendaBrutaDiaria>1530.40</VendaBrutaDiaria></DadosReducaoZ></Ecf></Mensagem></ReducaoZ>
XML
cat > "$PASTA/estoquemensal/EM-$(date +%m%Y).xml" <<XML
<?xml version="1.0" encoding="utf-8"?><Estoque Versao="1.0"><Mensagem><Estabelecimento><Ie>9012345678</Ie><DataReferenciaInicial>$(date +%Y-%m-01)</DataReferenciaInicial><Produtos><Produto><Codigo>P1</Codigo><Quantidade>120</Quantidade></Produto></Produtos></Estabelecimento></Mensagem></Estoque>
XML
# Estado do ECF que o substituto do driver lê (o ECF só é usado com empresa.ecf_marca preenchida).
printf 'porta=COM1\nligada=S\nformas=DINHEIRO;CARTAO CREDITO\n' > "$PASTA/ecf.txt"
mysql "$BANCO" <<SQL
INSERT INTO empresa (nromaquina, nome, fantasia, cnpj, ie, endereco, numero, bairro, cidade, codmunicipio, estado, cep, fone,
  optante, porta, nfce, serienfce, numnfce, serienfceaux, numnfceaux, certificado, certificadoaux)
VALUES (1, 'PADARIA PAO QUENTE LTDA', 'Pao Quente', '11222333000181', '9012345678', 'Rua das Flores', '100', 'Centro',
  'Curitiba', '4106902', 'PR', '80010000', '4133334444', 'LUCRO PRESUMIDO', 'Mesa', 'S', 1, 1, 2, 1,
  'CN=PADARIA PAO QUENTE LTDA:11222333000181', 'CN=PADARIA PAO QUENTE LTDA:11222333000181');
INSERT INTO config (id, cidtokennfce, cscnfce, cidtokennfceaux, cscnfceaux, tpambnfce, tempesperacnsultnfce, envioxmlnfce,
  emailenvioxml, impressora, smtpservidor, smtpporta, emailremetente)
VALUES (1, '000001', 'CSC0PAOQUENTE0000000000000000000001', '000002', 'CSC0PAOQUENTEFILIAL0000000000000002', '2', 3, 'N',
  'contador@escritorio.test', 'PDF', '127.0.0.1', 2525, 'nfce@paoquente.test');
INSERT INTO loja (id, nomeaux, cnpjaux, ieaux, foneaux, cepaux, enderecoaux, numeroaux, bairroaux, cidadeaux, codmunicaux, ufaux)
VALUES (1, 'PAO QUENTE FILIAL', '11444777000161', '9087654321', '4133335555', '80020000', 'Av. Sete de Setembro', '2000',
  'Batel', 'Curitiba', '4106902', 'PR');
INSERT INTO formapgto (descricao, tpag) VALUES ('DINHEIRO', '01'), ('CARTAO CREDITO', '03'), ('CARTAO DEBITO', '04');
INSERT INTO produto (codigo, descricao, ncm, cfop, origem, csttributacao, aliqicms, baseicms, csttributacaopis, pis, basepis,
  csttributacaocofins, cofins, basecofins) VALUES
  ('1', 'PAO FRANCES KG', '19059090', '5102', '0', '00', 18, 100, '01', 1.65, 100, '01', 7.6, 100),
  ('2', 'REFRIGERANTE LATA', '22021000', '5405', '0', '60', 0, 0, '04', 0, 0, '04', 0, 0),
  ('3', 'BOLO DE CENOURA', '19059090', '5102', '0', '20', 18, 80, '99', 0, 0, '99', 0, 0),
  ('4', 'LEITE INTEGRAL', '04012010', '5102', '0', '40', 0, 0, '06', 0, 0, '06', 0, 0);
INSERT INTO venda (idudata, nromaquina, data, tipo, cartao, valor, tipopgtovenda) VALUES
  (1, 1, NOW(), 'B', '', 20.50, 'V'), (2, 1, NOW(), 'M', '12', 31.00, 'V');
INSERT INTO entrega (identrega, nromaquina, data, valor, tipopgtovenda) VALUES (1, 1, NOW(), 16.00, 'F');
INSERT INTO venda_item (idudata, identrega, codigo, qtd, valorreal, valor, precototal) VALUES
  (1, 0, '1', 1.5, 10.00, 15.00, 15.00), (1, 0, '2', 1, 5.50, 5.50, 5.50),
  (2, 0, '3', 1, 25.00, 25.00, 25.00), (2, 0, '4', 2, 3.00, 6.00, 6.00),
  (0, 1, '1', 1, 10.00, 10.00, 10.00), (0, 1, '4', 2, 3.00, 6.00, 6.00);
INSERT INTO venda_pgto (idudata, identrega, nome, valor) VALUES (1, 0, '01', 20.50), (2, 0, '03', 31.00), (0, 1, '01', 16.00);
INSERT INTO nfce (idnfce, nromaquina, idudata, identrega, data, valor, informacoes, impresso, statuscancelamento, motivocancelamento) VALUES
  (1, 1, 1, 0, NOW(), 20.50, '', 'R', '', ''),
  (2, 1, 2, 0, NOW(), 31.00, '', '', '', ''),
  (3, 1, 0, 1, NOW(), 16.00, '', '', 'X', 'Cliente desistiu da entrega');
UPDATE venda SET idnfce = idudata; UPDATE entrega SET idnfce = 3;
INSERT INTO troca_cnpj (nromaquina, data, cnpj, serie, numnfce, feito, arquivo, caminho) VALUES
  (1, NOW() - INTERVAL 30 DAY, '11222333000181', 1, 1, 'S', 'Declaracao do contador: troca de CNPJ concluida.', 'C:\\\\taltatix\\\\declaracao.txt');
UPDATE empresa SET ecf_porta = 'COM1';
INSERT INTO ecfimprimir (arquivo, datamovimentoreducaoz) VALUES ('$PASTA/reducaoz/RZ-$ONTEM.xml', '$(date -d yesterday +%d/%m/%Y)');
INSERT INTO estoquemensal (arquivo, mes, ano) VALUES ('$PASTA/estoquemensal/EM-$(date +%m%Y).xml', $(date +%-m), $(date +%Y));
SQL
