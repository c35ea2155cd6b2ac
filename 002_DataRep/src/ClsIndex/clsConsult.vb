' Builds a fixed catalogue of 110 SQL statements in Microsoft Access (Jet) dialect and keeps them
' in one public array that callers read by position. The constructor fills every slot from 0 to
' 109, and nothing in the class runs the statements. Slots 0 and 1 delete duplicate rows from
' Agenda. The other slots create primary and secondary indexes, table by table in roughly
' alphabetical order. The deletes come before Agenda's primary key and unique index, whose
' creation would fail while duplicates remain, so a caller that runs the slots in array order
' cleans the data before indexing it.
Namespace ClsIndex
''' <summary>
''' The array has upper bound 109, which in Visual Basic gives 110 elements, indexes 0 through 109,
''' and the constructor assigns all of them. It is a public field, so callers can replace entries
''' after construction, and adding a statement means raising the bound and filling the new slot.
''' </summary>
Public Class clsConsult
    'Vetor que guarda os comandos com as consultas
    Public _IndexString(109) As String


    ''' <summary>
    ''' Each literal spans several source lines, so its line breaks and indentation become part of
    ''' the SQL text, which Jet reads as ordinary whitespace. Index names such as PrimaryKey, idx1
    ''' and idx2 repeat across tables because Jet scopes an index name to the table it belongs to.
    ''' </summary>
    Public Sub New()

        'Apontador de onde se encontra cada consulta
        'Inicio do vetor
        _IndexString(0) = "DELETE * FROM AGENDA WHERE REGISTRO IN (SELECT Agenda.registro
                               FROM Agenda
                               WHERE (((Agenda.registro) In (SELECT [registro] FROM [Agenda] As Tmp GROUP BY [registro] HAVING Count(*)>1 )))
                               ORDER BY Agenda.registro)"


        ' Removes Agenda rows that clash on the same medico, data and hora. The innermost
        ' correlated subquery keeps outer rows whose data belongs to a group of more than one row
        ' with that same hora and medico. TMP2 then groups those rows by data, hora and medico and
        ' picks the largest registro of each group for deletion. Example: rows 5 and 9 for one
        ' medico at the same date and hour give Max 9, so row 9 is deleted and row 5 stays. Each
        ' run removes one row per clashing group, ahead of the unique index in slot 3.
        _IndexString(1) = "DELETE * FROM AGENDA WHERE REGISTRO IN (SELECT Max([TMP2].registro) AS MAxDeregistro FROM (SELECT Agenda.[data], Agenda.[hora], Agenda.[medico], Agenda.[registro], Agenda.[paciente], Agenda.[telefone], Agenda.[tipo], Agenda.[convenio], Agenda.[procedimento]
                               FROM Agenda
                               WHERE (((Agenda.[data]) In (SELECT [data] FROM [Agenda] As Tmp GROUP BY [data],[hora],[medico] HAVING Count(*)>1  And [hora] = [Agenda].[hora] And [medico] = [Agenda].[medico])))
                               ORDER BY Agenda.[data], Agenda.[hora], Agenda.[medico]) as TMP2
                               GROUP BY TMP2.data, TMP2.hora, TMP2.medico)"

        ' WITH PRIMARY makes this index the table's primary key, so registro must be unique and
        ' non-null in every existing row or the statement fails. A Jet table holds only one
        ' primary index, so running this statement a second time on the same table also fails.
        _IndexString(2) = "CREATE INDEX PrimaryKey
                           ON Agenda (Registro)
                           WITH PRIMARY"

        ' Unique over the medico, data and hora combination, so no two rows may share doctor, date
        ' and hour. Creation fails while slot 1's duplicates remain, and later inserts that repeat
        ' a combination are rejected.
        _IndexString(3) = "CREATE UNIQUE INDEX [mddthr]
                           ON Agenda ([medico], [data], [hora])"

        ' Applies the same pair of indexes as slots 2 and 3 to Agenda_P. No duplicate-removal
        ' statement here targets that table, so both creations depend on Agenda_P already holding
        ' unique values.
        _IndexString(4) = "CREATE INDEX PrimaryKey
                           ON Agenda_P (Registro)
                           WITH PRIMARY"

        _IndexString(5) = "CREATE UNIQUE INDEX [mddthr]
                           ON Agenda_P ([medico], [data], [hora])"

        _IndexString(6) = "CREATE INDEX PrimaryKey
                           ON Anamnese (Registro)
                           WITH PRIMARY"

        _IndexString(7) = "CREATE INDEX PrimaryKey
                           ON CamposEsp (Contador)
                           WITH PRIMARY"

        _IndexString(8) = "CREATE INDEX Paciente
                           ON CamposEsp (Paciente)"

        _IndexString(9) = "CREATE INDEX tabela
                           ON CamposEsp (tabela)"

        ' In this table and in the matching Cat, Esp, Proc and ProcCBHPM tables that follow, idx1
        ' is a primary index on codigo, so each code appears at most once. idx2 on descricao is
        ' plain, so descriptions may repeat.
        _IndexString(10) = "CREATE INDEX idx1
                           ON Cat90 (codigo)
                           WITH PRIMARY"

        _IndexString(11) = "CREATE INDEX idx2
                           ON Cat90 (descricao)"

        _IndexString(12) = "CREATE INDEX idx1
                           ON Cat92 (codigo)
                           WITH PRIMARY"

        _IndexString(13) = "CREATE INDEX idx2
                           ON Cat92 (descricao)"

        _IndexString(14) = "CREATE INDEX idx1
                           ON Cat96 (codigo)
                           WITH PRIMARY"

        _IndexString(15) = "CREATE INDEX idx2
                           ON Cat96 (descricao)"

        _IndexString(16) = "CREATE INDEX PrimaryKey
                           ON CatCBHPM (codigo)
                           WITH PRIMARY"

        _IndexString(17) = "CREATE INDEX PrimaryKey
                           ON CatTUSS (codigo)
                           WITH PRIMARY"

        _IndexString(18) = "CREATE INDEX PrimaryKey
                           ON Cheques (registro)
                           WITH PRIMARY"

        _IndexString(19) = "CREATE INDEX paciente
                           ON Cheques (paciente)"

        _IndexString(20) = "CREATE INDEX vencimento
                           ON Cheques (vencimento)"

        _IndexString(21) = "CREATE INDEX idx1
                           ON CID10_capitulo (cod)
                           WITH PRIMARY"

        ' Unique but not primary: ult must differ across rows of CID10_capitulo, while the primary
        ' key stays on cod. Slot 25 repeats the same pattern for CID10_Grupos.
        _IndexString(22) = "CREATE UNIQUE INDEX idx2
                           ON CID10_capitulo (ult)"

        _IndexString(23) = "CREATE INDEX idx1
                           ON CID10_descricao (cod)
                           WITH PRIMARY"

        _IndexString(24) = "CREATE INDEX idx1
                           ON CID10_Grupos (cod)
                           WITH PRIMARY"

        _IndexString(25) = "CREATE UNIQUE INDEX idx2
                           ON CID10_Grupos (ult)"

        _IndexString(26) = "CREATE INDEX idx1
                           ON CID10_subgrupo (cod)
                           WITH PRIMARY"

        _IndexString(27) = "CREATE INDEX PrimaryKey
                           ON cidades (registro)
                           WITH PRIMARY"

        ' Indexes the same registro column that slot 27 made primary, this time without WITH
        ' PRIMARY or UNIQUE.
        _IndexString(28) = "CREATE INDEX cid1
                           ON cidades (registro)"

        _IndexString(29) = "CREATE INDEX cid2
                           ON cidades (nome)"

        _IndexString(30) = "CREATE INDEX PrimaryKey
                           ON Conf_Agenda (registro)
                           WITH PRIMARY"

        ' Unique on medico alone, so Conf_Agenda can hold at most one row per doctor.
        _IndexString(31) = "CREATE UNIQUE INDEX medico
                           ON Conf_Agenda (medico)"

        _IndexString(32) = "CREATE INDEX PrimaryKey
                           ON Consulta (atendimento)
                           WITH PRIMARY"

        _IndexString(33) = "CREATE INDEX PrimaryKey
                           ON Convenios (registro)
                           WITH PRIMARY"

        _IndexString(34) = "CREATE INDEX conv2
                           ON Convenios (Nome)"

        _IndexString(35) = "CREATE INDEX PrimaryKey
                           ON diagnosticos (registro)
                           WITH PRIMARY"

        _IndexString(36) = "CREATE INDEX diag2
                           ON diagnosticos (Nome)"

        _IndexString(37) = "CREATE INDEX CID
                           ON diagnosticos (CID)"

        _IndexString(38) = "CREATE INDEX PrimaryKey
                           ON Dias (contador)
                           WITH PRIMARY"

        _IndexString(39) = "CREATE INDEX PrimaryKey
                           ON Enderecos (registro)
                           WITH PRIMARY"

        _IndexString(40) = "CREATE INDEX ende1
                           ON Enderecos (Nome)"

        _IndexString(41) = "CREATE INDEX idx1
                           ON Esp90 (codigo)
                           WITH PRIMARY"

        _IndexString(42) = "CREATE INDEX idx2
                           ON Esp90 (descricao)"

        _IndexString(43) = "CREATE INDEX idx1
                           ON Esp92 (codigo)
                           WITH PRIMARY"

        _IndexString(44) = "CREATE INDEX idx2
                           ON Esp92 (descricao)"

        _IndexString(45) = "CREATE INDEX idx1
                           ON Esp96 (codigo)
                           WITH PRIMARY"

        _IndexString(46) = "CREATE INDEX idx2
                           ON Esp96 (descricao)"

        _IndexString(47) = "CREATE INDEX PrimaryKey
                           ON EspCBHPM (codigo)
                           WITH PRIMARY"

        _IndexString(48) = "CREATE INDEX PrimaryKey
                           ON Exame (registro)
                           WITH PRIMARY"

        ' A plain composite index on atendimento then exame, so the pair may repeat across rows.
        ' Slot 100 uses the same shape for Receitas with atendimento and receita.
        _IndexString(49) = "CREATE INDEX atendimento
                           ON Exame ([atendimento],[exame])"

        _IndexString(50) = "CREATE INDEX PrimaryKey
                           ON ExameSec (contador)
                           WITH PRIMARY"

        _IndexString(51) = "CREATE INDEX codcid
                           ON ExameSec (codcid)"

        _IndexString(52) = "CREATE INDEX PrimaryKey
                           ON Fatura (registro)
                           WITH PRIMARY"

        _IndexString(53) = "CREATE INDEX PrimaryKey
                           ON Feriados (registro)
                           WITH PRIMARY"

        _IndexString(54) = "CREATE INDEX medico
                           ON Feriados (medico)"

        _IndexString(55) = "CREATE INDEX PrimaryKey
                           ON Hospital (registro)
                           WITH PRIMARY"

        _IndexString(56) = "CREATE INDEX paciente
                           ON Hospital (paciente)"

        _IndexString(57) = "CREATE INDEX PrimaryKey
                           ON Imagem (registro)
                           WITH PRIMARY"

        ' Although it is named atendimento, this index covers Imagem's paciente column.
        _IndexString(58) = "CREATE INDEX atendimento
                           ON Imagem (paciente)"

        _IndexString(59) = "CREATE INDEX PrimaryKey
                           ON Itens_Lista_Exames (registro)
                           WITH PRIMARY"

        _IndexString(60) = "CREATE INDEX lista
                           ON Itens_Lista_Exames (lista)"

        _IndexString(61) = "CREATE INDEX exame
                           ON Itens_Lista_Exames (exame)"

        _IndexString(62) = "CREATE INDEX PrimaryKey
                           ON Itens_lista_medicamentos (registro)
                           WITH PRIMARY"

        _IndexString(63) = "CREATE INDEX lista
                           ON Itens_lista_medicamentos (lista)"

        _IndexString(64) = "CREATE INDEX PrimaryKey
                           ON Itens_recepcao (registro)
                           WITH PRIMARY"

        _IndexString(65) = "CREATE INDEX atendimento
                           ON Itens_recepcao (atendimento)"

        _IndexString(66) = "CREATE INDEX PrimaryKey
                           ON Laudos (registro)
                           WITH PRIMARY"

        ' WITH IGNORE NULL leaves rows whose paciente is null out of this index, so those rows
        ' cannot be found through it.
        _IndexString(67) = "CREATE INDEX Laudo_t1
                           ON Laudos (paciente)
                           WITH IGNORE NULL"

        _IndexString(68) = "CREATE INDEX PrimaryKey
                           ON Liberacao (contador)
                           WITH PRIMARY"

        ' Here the primary index has a name other than PrimaryKey. Only WITH PRIMARY gives it that
        ' role; the name does not matter.
        _IndexString(69) = "CREATE INDEX lin1
                           ON Linha (nome)
                           WITH PRIMARY"

        _IndexString(70) = "CREATE INDEX PrimaryKey
                           ON Lista_Espera (registro)
                           WITH PRIMARY"

        _IndexString(71) = "CREATE INDEX medico
                           ON Lista_Espera (medico)"

        _IndexString(72) = "CREATE INDEX horario
                           ON Lista_Espera (horario)"

        _IndexString(73) = "CREATE INDEX atendimento
                           ON Lista_Espera (atendimento)"

        _IndexString(74) = "CREATE INDEX PrimaryKey
                           ON Lista_Exames (registro)
                           WITH PRIMARY"

        _IndexString(75) = "CREATE INDEX PrimaryKey
                           ON Lista_Medicamentos (registro)
                           WITH PRIMARY"

        _IndexString(76) = "CREATE INDEX PrimaryKey
                           ON Medicamentos (registro)
                           WITH PRIMARY"

        _IndexString(77) = "CREATE INDEX nome
                           ON Medicamentos (nome)"

        _IndexString(78) = "CREATE INDEX PrimaryKey
                           ON Medicos (contador)
                           WITH PRIMARY"

        _IndexString(79) = "CREATE INDEX sol2
                           ON Medicos (nome)"

        ' The column name contains an accented letter and is bracketed. The names in slots 95 to
        ' 98 are bracketed too, because the tilde in the table names and the spaces in the index
        ' names would otherwise not parse.
        _IndexString(80) = "CREATE INDEX PrimaryKey
                           ON NomeEsp ([Código])
                           WITH PRIMARY"

        ' The primary key is paciente itself, so Notas can hold at most one row per patient.
        _IndexString(81) = "CREATE INDEX PrimaryKey
                           ON Notas (paciente)
                           WITH PRIMARY"

        _IndexString(82) = "CREATE INDEX PrimaryKey
                           ON Paciente (registro)
                           WITH PRIMARY"

        _IndexString(83) = "CREATE INDEX pac2
                           ON Paciente (nome)"

        _IndexString(84) = "CREATE INDEX idx1
                           ON Proc90 (codigo)
                           WITH PRIMARY"

        _IndexString(85) = "CREATE INDEX idx2
                           ON Proc90 (descricao)"

        _IndexString(86) = "CREATE INDEX idx1
                           ON Proc92 (codigo)
                           WITH PRIMARY"

        _IndexString(87) = "CREATE INDEX idx2
                           ON Proc92 (descricao)"

        _IndexString(88) = "CREATE INDEX idx1
                           ON Proc96 (codigo)
                           WITH PRIMARY"

        _IndexString(89) = "CREATE INDEX idx2
                           ON Proc96 (descricao)"

        _IndexString(90) = "CREATE INDEX idx1
                           ON ProcCBHPM (codigo)
                           WITH PRIMARY"

        _IndexString(91) = "CREATE INDEX idx2
                           ON ProcCBHPM (descricao)"

        _IndexString(92) = "CREATE INDEX PrimaryKey
                           ON Procedimentos (registro)
                           WITH PRIMARY"

        _IndexString(93) = "CREATE INDEX nome
                           ON Procedimentos (nome)"

        _IndexString(94) = "CREATE INDEX PrimaryKey
                           ON ProcTUSS (codigo)
                           WITH PRIMARY"

        _IndexString(95) = "CREATE INDEX Nome
                           ON [PW~Grupos] (Nome)
                           WITH PRIMARY"

        _IndexString(96) = "CREATE INDEX [Grupo e nome]
                           ON [PW~Tabelas] ([Grupo],[Nome])
                           WITH PRIMARY"

        ' A composite primary key: the same Nome may appear with different Senha values, but each
        ' Nome and Senha pair only once, and neither field may be null.
        _IndexString(97) = "CREATE INDEX [Nome e senha]
                           ON [PW~Usuarios] ([Nome],[Senha])
                           WITH PRIMARY"

        _IndexString(98) = "CREATE INDEX Grupo
                           ON [PW~Usuarios] (Grupo)"

        _IndexString(99) = "CREATE INDEX PrimaryKey
                           ON Receitas (registro)
                           WITH PRIMARY"

        _IndexString(100) = "CREATE INDEX atendimento
                           ON Receitas ([atendimento],[receita])"

        _IndexString(101) = "CREATE INDEX PrimaryKey
                           ON recepcao (contador)
                           WITH PRIMARY"

        _IndexString(102) = "CREATE INDEX paciente
                           ON recepcao (paciente)"

        _IndexString(103) = "CREATE INDEX medico
                           ON recepcao (medico)"

        _IndexString(104) = "CREATE INDEX PrimaryKey
                           ON Recibos (registro)
                           WITH PRIMARY"

        _IndexString(105) = "CREATE INDEX PrimaryKey
                           ON reserva (registro)
                           WITH PRIMARY"

        _IndexString(106) = "CREATE INDEX PrimaryKey
                           ON Solicitante (registro)
                           WITH PRIMARY"

        _IndexString(107) = "CREATE INDEX sol2
                           ON Solicitante (nome)"

        _IndexString(108) = "CREATE INDEX PrimaryKey
                           ON Valores (registro)
                           WITH PRIMARY"

        ' The last slot of the array. A plain composite index on convenio then procedimento, which
        ' is neither unique nor primary, so the pair may repeat across rows.
        _IndexString(109) = "CREATE INDEX convProc
                           ON Valores ([convenio],[procedimento])"

    End Sub

End Class
End Namespace
