' Login form that checks a user name and password against the PW~Usuarios table before the rest of
' the program runs. Both inputs are passed through mdlSenha.EncriptaPW and matched in a
' parameterized query on the shared connection cnn. On a match, the session's user, password,
' group and notes go into module-level vgPW* variables and the form closes. The failure counter
' vgNumTent allows three wrong attempts before the application exits.
Imports System.Data.OleDb

Public Class frmLoginInicial

    ''' <summary>
    ''' Failed-attempt counter starting at 1. The failures take it 1→2→3→4, so the third failure is
    ''' the one that pushes it past 3.
    ''' </summary>
    Private vgNumTent As Byte = 1

    ''' <summary>
    ''' Also called directly with Nothing arguments by the Escape handler and the lockout path, so
    ''' it must not depend on sender or e.
    ''' </summary>
    Private Sub btnFechar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnFechar.Click
        btnFechar.Enabled = False
        Application.Exit()
        End
    End Sub

    Private Sub btnEntrar_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnEntrar.Click
        Dim vlCmm As New OleDbCommand
        Dim vlRst As OleDbDataReader
        Try
            btnEntrar.Enabled = False
            Cursor = Cursors.WaitCursor
            ' Blank or whitespace-only input returns early without a query and without counting as
            ' an attempt.
            If txtUsuario.Text.Trim = String.Empty Then
                txtUsuario.Focus()
                btnEntrar.Enabled = True
                Cursor = Cursors.Default
                Exit Sub
            ElseIf txtSenha.Text.Trim = String.Empty Then
                txtSenha.Focus()
                btnEntrar.Enabled = True
                Cursor = Cursors.Default
                Exit Sub
            End If
            'Encripta usuario e senha
            vSql = "SELECT Grupo, Nome, Senha, Obs " & _
                   "FROM [PW~Usuarios] " & _
                   "WHERE Nome = ? " & _
                   "AND Senha = ? " & _
                   "ORDER BY Nome, Senha"
            vlCmm.CommandText = vSql
            vlCmm.CommandType = CommandType.Text
            vlCmm.Connection = cnn
            ' OleDb binds ? placeholders by position, not by name, so these two AddWithValue calls
            ' must stay in the same order as Nome and Senha in the SQL.
            vlCmm.Parameters.AddWithValue("Nome", mdlSenha.EncriptaPW(txtUsuario.Text.Trim))
            vlCmm.Parameters.AddWithValue("Senha", mdlSenha.EncriptaPW(txtSenha.Text.Trim))
            'Ckeck password
            vlRst = vlCmm.ExecuteReader
            If vlRst.Read = True Then
                vgPWUsuario = txtUsuario.Text.Trim
                vgPWSenha = txtSenha.Text.Trim
                ' The user and password are kept as typed. The GRUPO and OBS values read from the
                ' row are passed through EncriptaPW before being stored.
                vgPWGrupo = mdlSenha.EncriptaPW(vlRst("GRUPO"))
                vgPWObs = mdlSenha.EncriptaPW(vlRst("OBS"))
                vlRst.Close()
                vlCmm.Dispose()
                btnEntrar.Enabled = True
                Cursor = Cursors.Default
                Close()
            Else
                vgNumTent += 1
                ' Example: after the second failure vgNumTent is 3 and the user is warned. After
                ' the third it is 4, so the program is shut down.
                If vgNumTent <= 3 Then
                    vlRst.Close()
                    vlCmm.Dispose()
                    txtUsuario.Focus()
                    Cursor = Cursors.Default
                    btnEntrar.Enabled = True
                    MessageBox.Show("Usuário e/ou senha inválido(s)!", _
                                    "Acesso Recusado", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    vlRst.Close()
                    vlCmm.Dispose()
                    Cursor = Cursors.Default
                    btnEntrar.Enabled = True
                    MessageBox.Show("O programa será encerrado! Verifique se o Usuário e a Senha estão corretos.", _
                                    "Acesso Recusado", MessageBoxButtons.OK, MessageBoxIcon.Information)
                    btnFechar_Click(Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            btnEntrar.Enabled = True
            Cursor = Cursors.Default
            MessageBox.Show("Erro: " & ex.Message, "ERROR", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' A form-level KeyDown only sees keys pressed in child controls when KeyPreview is enabled.
    ''' </summary>
    Private Sub frmLoginInicial_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then btnFechar_Click(Nothing, Nothing)
    End Sub

    Private Sub txtSenha_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtSenha.GotFocus
        txtSenha.SelectAll()
    End Sub

    Private Sub txtUsuario_GotFocus(ByVal sender As Object, ByVal e As EventArgs) Handles txtUsuario.GotFocus
        txtUsuario.SelectAll()
    End Sub

    Private Sub txtSenha_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtSenha.KeyDown
        ' Enter moves focus to the next control like Tab. Suppressing the key keeps the text box
        ' from handling it.
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub txtUsuario_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles txtUsuario.KeyDown
        If e.KeyCode = Keys.Enter Then
            SendKeys.Send("{Tab}")
            e.SuppressKeyPress = True
        End If
    End Sub

    Private Sub frmLoginInicial_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Cursor = Cursors.WaitCursor
        lblVersao.Text = Application.ProductVersion
        Cursor = Cursors.Default
    End Sub

    Private Sub frmLoginInicial_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Resets the counter so the same instance shown again starts with three fresh attempts.
        vgNumTent = 1
    End Sub

End Class
