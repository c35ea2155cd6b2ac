Imports TISS.mdlSenha
Imports System.Data.OleDb
Imports System.Text
Imports System.Security.Cryptography

Module mdlPrincipal
    ''' <summary>
    ''' The four adapters stay Nothing until cria_RST runs after both connections open in inicia, so
    ''' fecharConexoes throws a NullReferenceException if it is called before a successful inicia.
    ''' </summary>
    Public daConfig As OleDb.OleDbDataAdapter
    Public daMedicos As OleDb.OleDbDataAdapter
    Public daConvenios As OleDb.OleDbDataAdapter
    Public daProcedimentos As OleDb.OleDbDataAdapter

    Private Declare Auto Function GetPrivateProfileString Lib "Kernel32" (ByVal lpAppName As String, ByVal lpKeyName As String, ByVal lpDefault As String, ByVal lpReturnedString As System.Text.StringBuilder, ByVal nSize As Int32, ByVal lpFileName As String) As Int32
    Public bDados As String
    Private SQLServer As String, SQLServerBD As String
    Public vSql As String

    ''' <summary>
    ''' cnn opens Consult.mdb and is the connection behind every adapter; cnnTISS opens TISS.mdb
    ''' separately.
    ''' </summary>
    Public cnn As New OleDb.OleDbConnection

    Public vgPWUsuario As String = String.Empty
    Public vgPWSenha As String = String.Empty
    Public vgPWGrupo As String = String.Empty
    Public vgPWObs As String = String.Empty

    Public cnnTISS As New OleDb.OleDbConnection

    ''' <summary>
    ''' Adapters are disposed first, then each connection is closed and disposed.
    ''' </summary>
    Sub fecharConexoes()
        daConfig.Dispose()
        daMedicos.Dispose()
        daConvenios.Dispose()
        daProcedimentos.Dispose()
        cnn.Close()
        cnn.Dispose()
        cnnTISS.Close()
        cnnTISS.Dispose()
    End Sub
    ''' <summary>
    ''' The caller creates and owns the MD5 instance; each hash byte becomes two lowercase hex
    ''' digits, so MD5's 16 bytes give a 32-character string.
    ''' </summary>
    Public Function GetMd5Hash(ByVal md5Hash As MD5, ByVal input As String) As String

        ' Convert the input string to a byte array and compute the hash.
        Dim data As Byte() = md5Hash.ComputeHash(Encoding.UTF8.GetBytes(input))

        ' Create a new Stringbuilder to collect the bytes
        ' and create a string.
        Dim sBuilder As New StringBuilder()

        ' Loop through each byte of the hashed data 
        ' and format each one as a hexadecimal string.
        Dim i As Int32
        For i = 0 To data.Length - 1
            sBuilder.Append(data(i).ToString("x2"))
        Next i

        ' Return the hexadecimal string.
        Return sBuilder.ToString()

    End Function
    ''' <summary>
    ''' No return type is declared, so the Boolean comes back as Object.
    ''' </summary>
    Public Function fileExists(ByVal path As String)
        If System.IO.File.Exists(path) = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' A missing file returns an empty string, not ValorDefault; the default applies only when the
    ''' file exists but the section or key is absent.
    ''' </summary>
    Public Function leArquivoINI(ByVal Secao As String, ByVal Entrada As String, ByVal ValorDefault As String, ByVal NomeDoINI As String) As String
        'Codigo Referente a Leitura de arquivos ini
        Dim BufferDoINI As New Text.StringBuilder(255)
        If fileExists(NomeDoINI) Then
            ' The API's return count is ignored and the text is read back from the buffer, so
            ' values longer than the 255-character buffer come back cut short.
            GetPrivateProfileString(Secao, Entrada, ValorDefault, BufferDoINI, 255, NomeDoINI)
            Return BufferDoINI.ToString
        Else
            Return String.Empty
        End If
    End Function

    Public Sub inicia()
        Try
            ' Both databases are expected in the application's startup folder.
            bDados = "Provider=Microsoft.Jet.OleDb.4.0; Data Source=" + Application.StartupPath + "\Consult.mdb; Jet OLEDB:Database Password=SENHA_DO_BANCO; Persist Security Info=False;"
            cnn.ConnectionString = bDados
            cnn.Open()
            With cnnTISS
                .ConnectionString = "Provider=Microsoft.Jet.OleDb.4.0; Data Source=" + Application.StartupPath + "\TISS.mdb; Jet OLEDB:Database Password=SENHA_DO_BANCO; Persist Security Info=False;"
                .Open()
            End With

            ' If either Open fails, control jumps to the Catch, cria_RST is skipped and the
            ' adapters stay Nothing; the error is only shown in a message box.
            Call cria_RST()

            ' The cursor is reset on both the success and the error path.
            Cursor.Current = Cursors.Default
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MessageBox.Show("Erro: " + ex.Message(), "Erro", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try


    End Sub

    ''' <summary>
    ''' Only builds the adapters; constructing an OleDbDataAdapter runs no query, so rows are
    ''' fetched only when an adapter is filled.
    ''' </summary>
    Private Sub cria_RST()
        vSql = "SELECT * FROM Config"
        daConfig = New OleDbDataAdapter(vSql, cnn)
        ' DoEvents lets the UI process pending messages between the steps.
        System.Windows.Forms.Application.DoEvents()

        ' Doctors flagged AGEN and inactive rows are excluded, sorted by name.
        vSql = "SELECT * FROM Medicos WHERE Flag<>'" + "AGEN" + "' AND NOT Inativo ORDER BY Nome"
        daMedicos = New OleDbDataAdapter(vSql, cnn)
        System.Windows.Forms.Application.DoEvents()

        vSql = "SELECT * FROM Convenios WHERE NOT Inativo ORDER BY Nome"
        daConvenios = New OleDbDataAdapter(vSql, cnn)
        System.Windows.Forms.Application.DoEvents()

        vSql = "SELECT * FROM Procedimentos WHERE NOT Inativo ORDER BY Nome"
        daProcedimentos = New OleDbDataAdapter(vSql, cnn)
        System.Windows.Forms.Application.DoEvents()

    End Sub

End Module
