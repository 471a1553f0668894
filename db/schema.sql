-- Banco do NFCeTaltatix (MariaDB). As tabelas de venda, entrega, produto e forma de pagamento
-- são gravadas pelo ponto de venda; as demais pelo transmissor.
CREATE TABLE empresa (
  nromaquina INT PRIMARY KEY,
  nome VARCHAR(100) NOT NULL DEFAULT '',
  fantasia VARCHAR(100) NOT NULL DEFAULT '',
  cnpj VARCHAR(14) NOT NULL DEFAULT '',
  ie VARCHAR(20) NOT NULL DEFAULT '',
  endereco VARCHAR(100) NOT NULL DEFAULT '',
  numero VARCHAR(20) NOT NULL DEFAULT '',
  bairro VARCHAR(60) NOT NULL DEFAULT '',
  cidade VARCHAR(60) NOT NULL DEFAULT '',
  codmunicipio VARCHAR(7) NOT NULL DEFAULT '',
  estado CHAR(2) NOT NULL DEFAULT '',
  cep VARCHAR(8) NOT NULL DEFAULT '',
  fone VARCHAR(20) NOT NULL DEFAULT '',
  optante VARCHAR(30) NOT NULL DEFAULT '',
  aliqcalccredsn DECIMAL(10,2) NOT NULL DEFAULT 0,
  porta VARCHAR(30) NOT NULL DEFAULT 'Mesa',
  nfce CHAR(1) NOT NULL DEFAULT 'N',
  serienfce INT NOT NULL DEFAULT 0,
  numnfce INT NOT NULL DEFAULT 0,
  serienfceaux INT NOT NULL DEFAULT 0,
  numnfceaux INT NOT NULL DEFAULT 0,
  serienfceaux3 INT NOT NULL DEFAULT 0,
  numnfceaux3 INT NOT NULL DEFAULT 0,
  certificado VARCHAR(255) NOT NULL DEFAULT '',
  certificadoaux VARCHAR(255) NOT NULL DEFAULT '',
  certificadoaux3 VARCHAR(255) NOT NULL DEFAULT '',
  emcontingencia CHAR(1) NOT NULL DEFAULT 'N',
  dataentradacontingencia DATETIME NULL,
  macaddressnfcetaltatix VARCHAR(30) NOT NULL DEFAULT '',
  ecf_marca VARCHAR(30) NULL,
  ecf_porta VARCHAR(30) NOT NULL DEFAULT ''
);

CREATE TABLE config (
  id INT PRIMARY KEY,
  cidtokennfce VARCHAR(10) NOT NULL DEFAULT '',
  cscnfce VARCHAR(60) NOT NULL DEFAULT '',
  cidtokennfceaux VARCHAR(10) NOT NULL DEFAULT '',
  cscnfceaux VARCHAR(60) NOT NULL DEFAULT '',
  cidtokennfceaux3 VARCHAR(10) NOT NULL DEFAULT '',
  cscnfceaux3 VARCHAR(60) NOT NULL DEFAULT '',
  tpambnfce CHAR(1) NOT NULL DEFAULT '2',
  tempesperacnsultnfce INT NOT NULL DEFAULT 3,
  envioxmlnfce CHAR(1) NOT NULL DEFAULT 'N',
  naoimprimircfe CHAR(1) NOT NULL DEFAULT 'N',
  emailenvioxml VARCHAR(100) NOT NULL DEFAULT '',
  impressora VARCHAR(60) NOT NULL DEFAULT '',
  smtpservidor VARCHAR(100) NOT NULL DEFAULT '',
  smtpporta INT NOT NULL DEFAULT 25,
  smtpusuario VARCHAR(100) NOT NULL DEFAULT '',
  smtpsenha VARCHAR(100) NOT NULL DEFAULT '',
  smtpssl CHAR(1) NOT NULL DEFAULT 'N',
  emailremetente VARCHAR(100) NOT NULL DEFAULT ''
);

CREATE TABLE loja (
  id INT PRIMARY KEY,
  nomeaux VARCHAR(100) NOT NULL DEFAULT '', cnpjaux VARCHAR(14) NOT NULL DEFAULT '',
  ieaux VARCHAR(20) NOT NULL DEFAULT '', foneaux VARCHAR(20) NOT NULL DEFAULT '',
  cepaux VARCHAR(8) NOT NULL DEFAULT '', enderecoaux VARCHAR(100) NOT NULL DEFAULT '',
  numeroaux VARCHAR(20) NOT NULL DEFAULT '', bairroaux VARCHAR(60) NOT NULL DEFAULT '',
  cidadeaux VARCHAR(60) NOT NULL DEFAULT '', codmunicaux VARCHAR(7) NOT NULL DEFAULT '',
  ufaux CHAR(2) NOT NULL DEFAULT '',
  nomeaux3 VARCHAR(100) NOT NULL DEFAULT '', cnpjaux3 VARCHAR(14) NOT NULL DEFAULT '',
  ieaux3 VARCHAR(20) NOT NULL DEFAULT '', foneaux3 VARCHAR(20) NOT NULL DEFAULT '',
  cepaux3 VARCHAR(8) NOT NULL DEFAULT '', enderecoaux3 VARCHAR(100) NOT NULL DEFAULT '',
  numeroaux3 VARCHAR(20) NOT NULL DEFAULT '', bairroaux3 VARCHAR(60) NOT NULL DEFAULT '',
  cidadeaux3 VARCHAR(60) NOT NULL DEFAULT '', codmunicaux3 VARCHAR(7) NOT NULL DEFAULT '',
  ufaux3 CHAR(2) NOT NULL DEFAULT ''
);

CREATE TABLE formapgto (
  idformapgto INT AUTO_INCREMENT PRIMARY KEY,
  descricao VARCHAR(60) NOT NULL,
  tpag CHAR(2) NOT NULL DEFAULT '99'
);

CREATE TABLE produto (
  codigo VARCHAR(20) PRIMARY KEY,
  descricao VARCHAR(120) NOT NULL,
  ncm VARCHAR(8) NOT NULL DEFAULT '',
  cfop VARCHAR(4) NOT NULL DEFAULT '5102',
  unidade VARCHAR(6) NOT NULL DEFAULT 'UN',
  origem CHAR(1) NOT NULL DEFAULT '0',
  csttributacao VARCHAR(3) NOT NULL DEFAULT '',
  aliqicms DECIMAL(10,2) NOT NULL DEFAULT 0, baseicms DECIMAL(10,2) NOT NULL DEFAULT 0,
  icmsst DECIMAL(10,2) NOT NULL DEFAULT 0, baseicmsst DECIMAL(10,2) NOT NULL DEFAULT 0,
  iva_mva DECIMAL(10,2) NOT NULL DEFAULT 0,
  csttributacaopis VARCHAR(2) NOT NULL DEFAULT '', pis DECIMAL(10,4) NOT NULL DEFAULT 0,
  basepis DECIMAL(10,2) NOT NULL DEFAULT 0,
  csttributacaocofins VARCHAR(2) NOT NULL DEFAULT '', cofins DECIMAL(10,4) NOT NULL DEFAULT 0,
  basecofins DECIMAL(10,2) NOT NULL DEFAULT 0
);

-- Venda (tipo B balcão, M mesa) e entrega; itens e pagamentos apontam para uma das duas.
CREATE TABLE venda (
  idudata BIGINT AUTO_INCREMENT PRIMARY KEY,
  idnfce BIGINT NOT NULL DEFAULT 0,
  nromaquina INT NOT NULL DEFAULT 1,
  data DATETIME NOT NULL,
  tipo CHAR(1) NOT NULL DEFAULT 'B',
  cartao VARCHAR(20) NOT NULL DEFAULT '',
  valor DECIMAL(12,2) NOT NULL DEFAULT 0,
  desconto DECIMAL(12,2) NOT NULL DEFAULT 0,
  tipopgtovenda CHAR(1) NOT NULL DEFAULT 'V',
  cnpj VARCHAR(14) NOT NULL DEFAULT '',
  cpfcliente VARCHAR(14) NOT NULL DEFAULT '',
  numfiscal INT NOT NULL DEFAULT 0,
  seriefiscal INT NOT NULL DEFAULT 0,
  tipofiscal VARCHAR(10) NOT NULL DEFAULT '',
  faturado CHAR(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE entrega (
  identrega BIGINT AUTO_INCREMENT PRIMARY KEY,
  idnfce BIGINT NOT NULL DEFAULT 0,
  nromaquina INT NOT NULL DEFAULT 1,
  data DATETIME NOT NULL,
  valor DECIMAL(12,2) NOT NULL DEFAULT 0,
  desconto DECIMAL(12,2) NOT NULL DEFAULT 0,
  tipopgtovenda CHAR(1) NOT NULL DEFAULT 'V',
  cnpj VARCHAR(14) NOT NULL DEFAULT '',
  cpfcliente VARCHAR(14) NOT NULL DEFAULT '',
  numfiscal INT NOT NULL DEFAULT 0,
  seriefiscal INT NOT NULL DEFAULT 0,
  tipofiscal VARCHAR(10) NOT NULL DEFAULT '',
  faturado CHAR(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE venda_item (
  id BIGINT AUTO_INCREMENT PRIMARY KEY,
  idudata BIGINT NOT NULL DEFAULT 0,
  identrega BIGINT NOT NULL DEFAULT 0,
  codigo VARCHAR(20) NOT NULL,
  qtd DECIMAL(12,3) NOT NULL DEFAULT 1,
  valorreal DECIMAL(12,2) NOT NULL DEFAULT 0,
  valor DECIMAL(12,2) NOT NULL DEFAULT 0,
  precototal DECIMAL(12,2) NOT NULL DEFAULT 0,
  desconto DECIMAL(12,2) NOT NULL DEFAULT 0
);

CREATE TABLE venda_pgto (
  id BIGINT AUTO_INCREMENT PRIMARY KEY,
  idudata BIGINT NOT NULL DEFAULT 0,
  identrega BIGINT NOT NULL DEFAULT 0,
  nome CHAR(2) NOT NULL,
  valor DECIMAL(12,2) NOT NULL DEFAULT 0
);

-- statusenvio: '' ou 'X' aguardando envio, 'P' em processamento, 'N' erro, 'S' enviada.
-- impresso: 'R' impressão requisitada, 'S' impressa, 'N' erro de impressão.
CREATE TABLE nfce (
  idnfce BIGINT AUTO_INCREMENT PRIMARY KEY,
  nromaquina INT NOT NULL DEFAULT 1,
  idudata BIGINT NOT NULL DEFAULT 0,
  identrega BIGINT NOT NULL DEFAULT 0,
  numnfce INT NOT NULL DEFAULT 0,
  serienfce INT NOT NULL DEFAULT 0,
  chave VARCHAR(44) NOT NULL DEFAULT '',
  protocolo VARCHAR(20) NOT NULL DEFAULT '',
  recibo VARCHAR(20) NOT NULL DEFAULT '',
  data DATETIME NOT NULL,
  valor DECIMAL(12,2) NOT NULL DEFAULT 0,
  statusenvio CHAR(1) NOT NULL DEFAULT '',
  statuscancelamento CHAR(1) NOT NULL DEFAULT '',
  protocolocancelamento VARCHAR(20) NOT NULL DEFAULT '',
  motivocancelamento VARCHAR(255) NOT NULL DEFAULT '',
  informacoes TEXT NOT NULL,
  xmsg VARCHAR(255) NOT NULL DEFAULT '',
  impresso CHAR(1) NOT NULL DEFAULT '',
  arquivo VARCHAR(255) NOT NULL DEFAULT '',
  xml LONGBLOB NULL,
  xmlcancelado LONGBLOB NULL,
  emissaoaux CHAR(1) NOT NULL DEFAULT 'N',
  cnpjauxiliar VARCHAR(14) NOT NULL DEFAULT '',
  emcontingencia CHAR(1) NOT NULL DEFAULT 'N',
  tpambnfce INT NOT NULL DEFAULT 2,
  docnfce VARCHAR(14) NOT NULL DEFAULT '',
  tipopgto CHAR(1) NOT NULL DEFAULT '',
  xmlenviado CHAR(1) NOT NULL DEFAULT 'N'
);

CREATE TABLE nfce_inutilizacao (
  idnfceinutilizacao BIGINT AUTO_INCREMENT PRIMARY KEY,
  nroinicio INT NOT NULL,
  nrofinal INT NOT NULL,
  justificativa VARCHAR(255) NOT NULL DEFAULT '',
  protocolo VARCHAR(20) NOT NULL DEFAULT '',
  cnpj VARCHAR(14) NOT NULL DEFAULT '',
  data DATETIME NOT NULL
);

CREATE TABLE log_contingencia (
  id BIGINT AUTO_INCREMENT PRIMARY KEY,
  tipo CHAR(1) NOT NULL,
  nromaquina INT NOT NULL,
  motivo VARCHAR(255) NOT NULL DEFAULT '',
  data DATETIME NOT NULL
);

-- Trocas de CNPJ: feito 'N' enquanto a nova série e número não foram informados.
CREATE TABLE troca_cnpj (
  id BIGINT AUTO_INCREMENT PRIMARY KEY,
  nromaquina INT NOT NULL DEFAULT 1,
  data DATETIME NOT NULL,
  cnpj VARCHAR(14) NOT NULL DEFAULT '',
  serie INT NOT NULL DEFAULT 0,
  numnfce INT NOT NULL DEFAULT 0,
  feito CHAR(1) NOT NULL DEFAULT 'N',
  arquivo LONGBLOB NULL,
  caminho VARCHAR(255) NOT NULL DEFAULT ''
);

-- PAF-ECF Bloco X: reduções Z e estoques mensais a assinar, e as respostas da SEFAZ.
CREATE TABLE ecfimprimir (
  idecfimprimir BIGINT AUTO_INCREMENT PRIMARY KEY,
  arquivo VARCHAR(255) NOT NULL DEFAULT '',
  datamovimentoreducaoz VARCHAR(10) NOT NULL DEFAULT '',
  enviosefaz CHAR(1) NOT NULL DEFAULT '',
  reciboenviosefaz VARCHAR(40) NOT NULL DEFAULT ''
);

CREATE TABLE estoquemensal (
  idestoquemensal BIGINT AUTO_INCREMENT PRIMARY KEY,
  arquivo VARCHAR(255) NOT NULL DEFAULT '',
  mes INT NOT NULL,
  ano INT NOT NULL,
  reciboenviosefaz VARCHAR(40) NOT NULL DEFAULT ''
);

CREATE TABLE respostablocox (
  idrespostablocox BIGINT AUTO_INCREMENT PRIMARY KEY,
  idecfimprimir BIGINT NOT NULL DEFAULT 0,
  idestoquemensal BIGINT NOT NULL DEFAULT 0,
  recibo VARCHAR(40) NOT NULL DEFAULT '',
  tipo VARCHAR(20) NOT NULL DEFAULT '',
  datareferencia VARCHAR(20) NOT NULL DEFAULT '',
  situacaoprocessamentocodigo VARCHAR(5) NOT NULL DEFAULT '',
  situacaoprocessamentodescricao VARCHAR(255) NOT NULL DEFAULT '',
  mensagem TEXT NOT NULL
);
