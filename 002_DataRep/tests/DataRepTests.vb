Imports System.IO
Imports System.Linq
Imports Xunit

''' <summary>
''' Each test starts with the sample Consult.mdb alone beside the program, opens the main window as
''' the program does and clicks through the steps.
''' </summary>
Public Class DataRepTests
    Implements IDisposable

    ''' <summary>
    ''' Folder beside the running program, where the program looks for its databases; each test
    ''' prepares its files here.
    ''' </summary>
    Private ReadOnly pasta As String = Application.StartupPath
    Private ReadOnly dialogos As New Dialogs
    ''' <summary>
    ''' Replaced by each call to Abrir and disposed in Dispose, so it always refers to the latest
    ''' window opened.
    ''' </summary>
    Private frm As frmPrincipal

    ''' <summary>
    ''' xUnit builds a new instance for every test, so this cleanup runs before each test.
    ''' </summary>
    Public Sub New()
        For Each arquivo As String In Directory.GetFiles(pasta, "*.mdb")
            File.Delete(arquivo)
        Next
        ' Logs is added by hand and checked with Exists because it may be absent, unlike the Back*
        ' folders that GetDirectories has just found.
        For Each backup As String In Directory.GetDirectories(pasta, "Back*").Concat({Path.Combine(pasta, "Logs")})
            If Directory.Exists(backup) Then Directory.Delete(backup, True)
        Next
        ' File.Copy without overwrite throws if the target exists, so the .mdb deletes above must
        ' come first.
        File.Copy(Path.Combine(pasta, "sample", "Consult.mdb"), Path.Combine(pasta, "Consult.mdb"))
    End Sub

    Private Sub Abrir()
        ' Disposes the earlier window so that reopening within one test leaves a single live form.
        If frm IsNot Nothing Then frm.Dispose()
        frm = New frmPrincipal()
        frm.Show()
        Dialogs.Pump()
    End Sub

    ''' <summary>
    ''' Step 2 is only enabled once step 1 has copied the database, so the two clicks must stay in
    ''' this order.
    ''' </summary>
    Private Sub CopiarECompactar()
        Abrir()
        frm.btnCopiarBancoDados.PerformClick()
        frm.btnCompactarReparar.PerformClick()
    End Sub

    ''' <summary>
    ''' The values fill the ? placeholders in order, and every result comes back as text, such as
    ''' "1".
    ''' </summary>
    Private Function Consulta(ByVal sql As String, ByVal ParamArray valores() As Object) As List(Of String)
        Return Sqlite.Consulta(Path.Combine(pasta, "Consult.mdb"), sql, valores)
    End Function

    Private Function Log() As String()
        Return File.ReadAllLines(Path.Combine(pasta, "Logs", "erroDataRep.txt"))
    End Function

    <Fact>
    Public Sub FindsTheDatabaseBesideTheProgram()
        Abrir()
        Assert.Equal("Siga os passoas abaixo --- " & pasta & "\Consult.mdb", frm.txtMsg.Text)
        Assert.True(frm.btnCopiarBancoDados.Enabled)
    End Sub

    <Fact>
    Public Sub TheLastDatabaseOfTheListIsChosen()
        ' With Consult, Contas and Hemodoc present, the expected pick is Contas even though
        ' Hemodoc sorts last by name.
        File.Copy(Path.Combine(pasta, "Consult.mdb"), Path.Combine(pasta, "Contas.mdb"))
        File.Copy(Path.Combine(pasta, "Consult.mdb"), Path.Combine(pasta, "Hemodoc.mdb"))
        Abrir()
        Assert.EndsWith("\Contas.mdb", frm.txtMsg.Text)
    End Sub

    <Fact>
    Public Sub NoDatabaseDisablesStep1()
        ' The constructor removed every other .mdb, so this leaves none.
        File.Delete(Path.Combine(pasta, "Consult.mdb"))
        Abrir()
        Assert.EndsWith("\Banco de dados não encontrado!", frm.txtMsg.Text)
        Assert.False(frm.btnCopiarBancoDados.Enabled)
        Assert.False(frm.pgbCopiarBancoDados.Enabled)
    End Sub

    <Fact>
    Public Sub CopiesTheDatabaseIntoABackFolder()
        Abrir()
        frm.btnCopiarBancoDados.PerformClick()
        ' Assert.Single fails on zero or several Back* folders, and the constructor removed any
        ' earlier ones.
        Dim backup As String = Assert.Single(Directory.GetDirectories(pasta, "Back*"))
        Assert.Equal(File.ReadAllBytes(Path.Combine(pasta, "Consult.mdb")), File.ReadAllBytes(Path.Combine(backup, "Consult.mdb")))
        Assert.Equal(0, frm.pgbCopiarBancoDados.Value)
        Assert.False(frm.btnCopiarBancoDados.Enabled)
        Assert.True(frm.btnCompactarReparar.Enabled)
        Assert.Empty(dialogos.Messages)
    End Sub

    <Fact>
    Public Sub CompactsTheDatabaseUnderItsOwnName()
        CopiarECompactar()
        Assert.Empty(dialogos.Messages)
        Assert.False(File.Exists(Path.Combine(pasta, "BKPDTDCConsult.mdb")))
        ' Compaction keeps every row, including the repeated 2 and the 4 that reindexing later
        ' drops.
        Assert.Equal({"1", "2", "2", "3", "4", "5"}, Consulta("SELECT registro FROM Agenda ORDER BY registro"))
        Assert.Equal({"Ana Souza"}, Consulta("SELECT nome FROM Paciente WHERE registro = ?", 1))
        Assert.True(frm.btnReindexarBancoDados.Enabled)
    End Sub

    <Fact>
    Public Sub AFailedCompactionPutsTheDatabaseBack()
        ' 5000 bytes of 7 form a file that cannot be opened as a database.
        Dim danificado() As Byte = Enumerable.Repeat(CByte(7), 5000).ToArray()
        File.WriteAllBytes(Path.Combine(pasta, "Consult.mdb"), danificado)
        CopiarECompactar()
        Assert.StartsWith("ERROR: Erro: ", Assert.Single(dialogos.Messages))
        ' After the failure, the database must be back byte for byte and no BKPDTDC copy may be
        ' left.
        Assert.Equal(danificado, File.ReadAllBytes(Path.Combine(pasta, "Consult.mdb")))
        Assert.False(File.Exists(Path.Combine(pasta, "BKPDTDCConsult.mdb")))
        Assert.False(frm.btnReindexarBancoDados.Enabled)
    End Sub

    <Fact>
    Public Sub ReindexRemovesTheRepeatsAndCreatesTheIndexes()
        CopiarECompactar()
        frm.btnReindexarBancoDados.PerformClick()
        Assert.Empty(dialogos.Messages)
        Assert.Equal({"1", "3", "5"}, Consulta("SELECT registro FROM Agenda ORDER BY registro"))
        ' 110 commands less the two deletes, and Fatura, whose AutoNumber key exists already.
        Assert.Equal(107, CInt(Consulta("SELECT count(*) FROM sqlite_master WHERE type = ?", "index")(0)))
        ' After reindexing, the only unique index on Agenda besides its primary key is
        ' Agenda.mddthr.
        Assert.Equal({"Agenda.mddthr"}, Consulta("SELECT name FROM sqlite_master WHERE tbl_name = ? AND sql LIKE ? AND name NOT LIKE ?", "Agenda", "CREATE UNIQUE INDEX%", "%.primary"))
        Assert.Equal(111, frm.pgbReindexarBancoDados.Maximum)
        Assert.Equal(0, frm.pgbReindexarBancoDados.Value)
        ' Two lines means the header plus the single Fatura entry.
        Assert.Equal(2, Log().Length)
        Assert.EndsWith(" - Reindexando - 3283 - 3283 - Primary key already exists.", Log()(1))
    End Sub

    <Fact>
    Public Sub AnyOtherFailureIsLoggedAndShown()
        ' Two Agenda_P rows that differ only in registro make its unique index fail to build.
        Consulta("INSERT INTO Agenda_P (registro, data, hora, medico) VALUES (?, ?, ?, ?), (?, ?, ?, ?)", 1, "2026-12-01", "08:00", 1, 2, "2026-12-01", "08:00", 1)
        CopiarECompactar()
        frm.btnReindexarBancoDados.PerformClick()
        Dim mensagem As String = Assert.Single(dialogos.Messages)
        ' 19 is SQLite's constraint error code, and it is written twice in both the message and
        ' the log.
        Assert.StartsWith("ERROR: Erro: 19 - 19 - ", mensagem)
        Assert.Contains(" - Reindexando - 19 - 19 - ", Log()(1))
        Assert.Empty(Consulta("SELECT name FROM sqlite_master WHERE name = ?", "Agenda_P.mddthr"))
        ' Only the primary key index remains on Agenda_P after the failed build.
        Assert.Equal({"Agenda_P.PrimaryKey.primary"}, Consulta("SELECT name FROM sqlite_master WHERE type = ? AND tbl_name = ?", "index", "Agenda_P"))
    End Sub

    <Fact>
    Public Sub EachFailureIsLoggedUnderOneHeader()
        ' The second run repeats every step on a database that already carries the indexes from
        ' the first run.
        CopiarECompactar()
        frm.btnReindexarBancoDados.PerformClick()
        CopiarECompactar()
        frm.btnReindexarBancoDados.PerformClick()
        Assert.Empty(dialogos.Messages)
        Dim linhas() As String = Log()
        Assert.Equal("Data e hora realização - Etapa execução - Código do erro e mensagem", linhas(0).TrimStart(ChrW(&HFEFF)))
        ' Fatura's key on the first run; every index and key of the 108 on the second.
        Assert.Equal(1 + 1 + 108, linhas.Length)
        ' Each entry holds a date and time, the step, and either error 3283 or error 3375.
        Assert.All(linhas.Skip(1), Sub(linha) Assert.Matches("^\S+ \S+ - Reindexando - (3283 - 3283 - Primary key already exists\.|3375 - 3375 - Table '.+' already has an index named '.+'\.)$", linha))
    End Sub

    ''' <summary>
    ''' Runs after every test, closing the window and the Dialogs instance.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        If frm IsNot Nothing Then frm.Dispose()
        dialogos.Dispose()
    End Sub
End Class
