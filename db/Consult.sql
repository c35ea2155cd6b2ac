-- Consult.mdb, the office database, in its plainest working form for the Jet stand-in
-- (stubs/OleDb, over SQLite): each table and column that DataRep's reindexing and TISS name.
-- Dates are yyyy-MM-dd text. Jet's AutoNumber keys that the programs read back are INTEGER
-- PRIMARY KEY; every other key and index is made by DataRep's step 3.

CREATE TABLE Agenda (registro INTEGER, data DATETIME, hora TEXT, medico INTEGER, paciente TEXT, telefone TEXT, tipo TEXT, convenio INTEGER, procedimento INTEGER);
CREATE TABLE Agenda_P (registro INTEGER, data DATETIME, hora TEXT, medico INTEGER);
CREATE TABLE Anamnese (registro INTEGER);
CREATE TABLE CamposEsp (contador INTEGER, paciente INTEGER, tabela TEXT);
CREATE TABLE Cat90 (codigo TEXT, descricao TEXT);
CREATE TABLE Cat92 (codigo TEXT, descricao TEXT);
CREATE TABLE Cat96 (codigo TEXT, descricao TEXT);
CREATE TABLE CatCBHPM (codigo TEXT);
CREATE TABLE CatTUSS (codigo TEXT);
CREATE TABLE Cheques (registro INTEGER, paciente INTEGER, vencimento DATETIME);
CREATE TABLE CID10_capitulo (cod TEXT, ult TEXT);
CREATE TABLE CID10_descricao (cod TEXT);
CREATE TABLE CID10_Grupos (cod TEXT, ult TEXT);
CREATE TABLE CID10_subgrupo (cod TEXT);
CREATE TABLE cidades (registro INTEGER, nome TEXT);
CREATE TABLE Conf_Agenda (registro INTEGER, medico INTEGER);
CREATE TABLE Consulta (atendimento INTEGER);
CREATE TABLE diagnosticos (registro INTEGER, nome TEXT, CID TEXT);
CREATE TABLE Dias (contador INTEGER);
CREATE TABLE Enderecos (registro INTEGER, nome TEXT);
CREATE TABLE Esp90 (codigo TEXT, descricao TEXT);
CREATE TABLE Esp92 (codigo TEXT, descricao TEXT);
CREATE TABLE Esp96 (codigo TEXT, descricao TEXT);
CREATE TABLE EspCBHPM (codigo TEXT);
CREATE TABLE Exame (registro INTEGER, atendimento INTEGER, exame INTEGER);
CREATE TABLE ExameSec (contador INTEGER, codcid TEXT);
CREATE TABLE Feriados (registro INTEGER, medico INTEGER);
CREATE TABLE Hospital (registro INTEGER, paciente INTEGER);
CREATE TABLE Imagem (registro INTEGER, paciente INTEGER);
CREATE TABLE Itens_Lista_Exames (registro INTEGER, lista INTEGER, exame INTEGER);
CREATE TABLE Itens_lista_medicamentos (registro INTEGER, lista INTEGER);
CREATE TABLE Laudos (registro INTEGER, paciente INTEGER);
CREATE TABLE Liberacao (contador INTEGER);
CREATE TABLE Linha (nome TEXT);
CREATE TABLE Lista_Espera (registro INTEGER, medico INTEGER, horario TEXT, atendimento INTEGER);
CREATE TABLE Lista_Exames (registro INTEGER);
CREATE TABLE Lista_Medicamentos (registro INTEGER);
CREATE TABLE Medicamentos (registro INTEGER, nome TEXT);
CREATE TABLE NomeEsp ([Código] TEXT);
CREATE TABLE Notas (paciente INTEGER);
CREATE TABLE Proc90 (codigo TEXT, descricao TEXT);
CREATE TABLE Proc92 (codigo TEXT, descricao TEXT);
CREATE TABLE Proc96 (codigo TEXT, descricao TEXT);
CREATE TABLE ProcCBHPM (codigo TEXT, descricao TEXT);
CREATE TABLE ProcTUSS (codigo TEXT);
CREATE TABLE [PW~Grupos] (Nome TEXT);
CREATE TABLE [PW~Tabelas] (Grupo TEXT, Nome TEXT);
CREATE TABLE Receitas (registro INTEGER, atendimento INTEGER, receita INTEGER);
CREATE TABLE Recibos (registro INTEGER);
CREATE TABLE reserva (registro INTEGER);
CREATE TABLE Solicitante (registro INTEGER, nome TEXT);
CREATE TABLE Valores (registro INTEGER, convenio INTEGER, procedimento INTEGER);

-- What TISS reads and writes. Users and groups are stored through TISS's EncriptaPW.
CREATE TABLE Config (registro INTEGER);
CREATE TABLE [PW~Usuarios] (Grupo TEXT, Nome TEXT, Senha TEXT, Obs TEXT);
CREATE TABLE Medicos (contador INTEGER, nome TEXT, flag TEXT, inativo BOOLEAN, pessoaJ TEXT, cnes TEXT, cnesPj TEXT, cod_CRM TEXT, crm TEXT, crmUf TEXT, cbos TEXT);
CREATE TABLE Convenios (registro INTEGER, nome TEXT, inativo BOOLEAN, registroANS TEXT);
CREATE TABLE Procedimentos (registro INTEGER, nome TEXT, inativo BOOLEAN, AMB TEXT, tabela TEXT);
CREATE TABLE CodPrestadorOperadora (medico INTEGER, convenio INTEGER, codigo_Prestador TEXT, tag TEXT);
CREATE TABLE Paciente (registro INTEGER, nome TEXT, CNS TEXT);
-- A visit, and its items: one procedure each, under the guide numbers that TISS sends.
CREATE TABLE recepcao (contador INTEGER, paciente INTEGER, medico INTEGER, data DATETIME, carteira TEXT, RN TEXT, acidente TEXT, tipoConsulta TEXT, carater TEXT, tipoAtendimento TEXT);
CREATE TABLE Itens_recepcao (registro INTEGER, atendimento INTEGER, procedimento INTEGER, convenio INTEGER, qtde INTEGER, valor_Unitario CURRENCY, valor CURRENCY,
  guia_Prestador TEXT, guia_Operadora TEXT, data_Autorizacao DATETIME, senha TEXT, validade_Senha DATETIME, data_Liberacao DATETIME,
  hora_Inicial TEXT, hora_Final TEXT, via_Acesso TEXT, reducao_Acrescimo TEXT, guia BOOLEAN, pago BOOLEAN, enviado DATETIME, Lote_TISS INTEGER);
CREATE TABLE Fatura (registro INTEGER PRIMARY KEY, Data_Envio DATETIME, Data_Recebido DATETIME, Valor_Envio CURRENCY, Valor_Recebido CURRENCY, Valor_Glosa CURRENCY,
  Lote_TISS INTEGER, DataMin DATETIME, DataMax DATETIME, Nota_Fiscal TEXT, Total_Contas INTEGER, Desconto CURRENCY);
CREATE TABLE Itens_Procedimento_Fatura (Fatura INTEGER, Procedimento INTEGER, Qtde INTEGER, Valor_Total CURRENCY, CodTUSS TEXT);
CREATE TABLE Itens_Medico_Fatura (Fatura INTEGER, Medico INTEGER, Qtde INTEGER, Valor_Total CURRENCY);
CREATE TABLE Itens_Convenio_Fatura (Fatura INTEGER, Convenio INTEGER, Qtde INTEGER, Valor_Total CURRENCY);

-- The stored queries of the two guide types: one row per visit item, each column from a table.
CREATE VIEW v_Guia_ConsultaV30301 AS
SELECT Convenios.registroANS AS registroANS, Itens_recepcao.guia_Prestador AS numeroGuiaPrestador, Itens_recepcao.guia_Operadora AS numeroGuiaOperadora,
  recepcao.carteira AS numeroCarteira, recepcao.RN AS atendimentoRN, Paciente.nome AS nomeBeneficiario, Paciente.CNS AS numeroCNS,
  Medicos.nome AS nomeContratadoFISICO, Medicos.pessoaJ AS nomeContratadoJURIDICO, Medicos.cnes AS CNESFISICO, Medicos.cnesPj AS CNESJURIDICO,
  Medicos.nome AS nomeProfissional, Medicos.cod_CRM AS conselhoProfissional, Medicos.crm AS numeroConselhoProfissional, Medicos.crmUf AS UF, Medicos.cbos AS CBOS,
  recepcao.acidente AS indicacaoAcidente, recepcao.data AS dataAtendimento, Itens_recepcao.data_Liberacao AS dataLiberacao, recepcao.tipoConsulta AS tipoConsulta,
  Procedimentos.tabela AS codigoTabela, Procedimentos.AMB AS codigoProcedimento, Itens_recepcao.valor AS valorProcedimento,
  Itens_recepcao.convenio AS registroConvenio, recepcao.medico AS registroMedico, Itens_recepcao.procedimento AS registroProcedimento,
  Itens_recepcao.guia AS guia, Itens_recepcao.pago AS pago, Itens_recepcao.enviado AS enviado, Itens_recepcao.registro AS registroItensRecepcao
FROM Itens_recepcao
  INNER JOIN recepcao ON recepcao.contador = Itens_recepcao.atendimento
  INNER JOIN Paciente ON Paciente.registro = recepcao.paciente
  INNER JOIN Medicos ON Medicos.contador = recepcao.medico
  INNER JOIN Convenios ON Convenios.registro = Itens_recepcao.convenio
  INNER JOIN Procedimentos ON Procedimentos.registro = Itens_recepcao.procedimento;

-- The visit's doctor is both the requesting and the executing professional.
CREATE VIEW v_Guia_SPSADTV30301 AS
SELECT Convenios.registroANS AS registroANS, Itens_recepcao.guia_Prestador AS numeroGuiaPrestador, Itens_recepcao.guia_Operadora AS numeroGuiaOperadora,
  Itens_recepcao.data_Autorizacao AS dataAutorizacao, Itens_recepcao.senha AS senha, Itens_recepcao.validade_Senha AS dataValidadeSenha,
  recepcao.carteira AS numeroCarteira, recepcao.RN AS atendimentoRN, Paciente.nome AS nomeBeneficiario, Paciente.CNS AS numeroCNS,
  Medicos.nome AS nomeContratadoSolicitanteFISICO, Medicos.pessoaJ AS nomeContratadoSolicitanteJURIDICO, Medicos.nome AS nomeProfissionalSOLICITANTE,
  Medicos.cod_CRM AS conselhoProfissionalSOLICITANTE, Medicos.crm AS numeroConselhoProfissionalSOLICITANTE, Medicos.crmUf AS UFSOLICITANTE, Medicos.cbos AS CBOSSOLICITANTE,
  recepcao.data AS dataAtendimento, Itens_recepcao.data_Liberacao AS dataLiberacao, recepcao.carater AS caraterAtendimento,
  Medicos.nome AS nomeContratadoFISICOEXECUTANTE, Medicos.pessoaJ AS nomeContratadoJURIDICOEXECUTANTE, Medicos.cnes AS CNESFISICOEXECUTANTE,
  Medicos.cnesPj AS CNESJURIDICOEXECUTANTE, Medicos.nome AS nomeProfissionalEXECUTANTE,
  recepcao.tipoAtendimento AS tipoAtendimento, recepcao.acidente AS indicacaoAcidente, recepcao.tipoConsulta AS tipoConsulta,
  recepcao.data AS dataExecucaoAtendimento, Itens_recepcao.data_Liberacao AS dataExecucaoLiberacao, Itens_recepcao.hora_Inicial AS horaInicial, Itens_recepcao.hora_Final AS horaFinal,
  Procedimentos.tabela AS codigoTabela, Procedimentos.AMB AS codigoProcedimento, Procedimentos.nome AS descricaoProcedimento,
  Itens_recepcao.qtde AS quantidadeExecutada, Itens_recepcao.via_Acesso AS viaAcesso, Itens_recepcao.reducao_Acrescimo AS reducaoAcrescimo,
  Itens_recepcao.valor_Unitario AS valorUnitario, Itens_recepcao.valor AS valorTotal,
  recepcao.medico AS registroMedico, Itens_recepcao.convenio AS registroConvenio, Itens_recepcao.procedimento AS registroProcedimento,
  Itens_recepcao.guia AS guia, Itens_recepcao.pago AS pago, Itens_recepcao.enviado AS enviado, Itens_recepcao.registro AS registroItensRecepcao
FROM Itens_recepcao
  INNER JOIN recepcao ON recepcao.contador = Itens_recepcao.atendimento
  INNER JOIN Paciente ON Paciente.registro = recepcao.paciente
  INNER JOIN Medicos ON Medicos.contador = recepcao.medico
  INNER JOIN Convenios ON Convenios.registro = Itens_recepcao.convenio
  INNER JOIN Procedimentos ON Procedimentos.registro = Itens_recepcao.procedimento;
