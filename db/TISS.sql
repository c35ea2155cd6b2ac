-- TISS.mdb, TISS's record of the batches it sent, in its plainest working form for the Jet
-- stand-in (stubs/OleDb, over SQLite). Registro grows with each insert, as TISS reads it back.
CREATE TABLE TISS (Registro INTEGER PRIMARY KEY, DataInicial DATETIME, DataFinal DATETIME, Hora TEXT, medico TEXT, hash TEXT, nomeArquivo TEXT, dataUtilizada TEXT,
  tipoGuia TEXT, codigoPrestadorOperadora TEXT, tagCodigoPrestador TEXT, lote INTEGER, pessoaJuridica BOOLEAN, totalContas INTEGER, dataHoraGerado DATETIME,
  usuario TEXT, computador TEXT);
CREATE TABLE medicosTISS (registroMedico INTEGER, nomeMedico TEXT, registroTISS INTEGER);
CREATE TABLE conveniosTISS (registroConvenio INTEGER, nomeConvenio TEXT, registroTISS INTEGER);
CREATE TABLE procedimentosTISS (registroProcedimento INTEGER, nomeProcedimento TEXT, registroTISS INTEGER);
