Imports SysCrip

Module mdlSenha
    Public Function EncriptaPW(ByVal vgSt As String) As String
        ' Padding to 25 characters gives a fixed input length; Trim then strips spaces from the
        ' ends of the encrypted result.
        Return (mdlSenha.Cript(vgSt.PadRight(25), "CHAVE_CRIPT")).Trim
    End Function

    Public Function Cript(ByVal ST As String, ByVal Pw As String) As String
        Dim Res As String = String.Empty
        Dim I As Integer
        Dim LR As Integer
        Dim iPw As Integer
        Dim iST As Integer
        Dim j As Integer = 0
        For I = 0 To ST.Length - 1
            If j > (Pw.Length - 1) Then j = 0
            ' The key cycles through its characters via j, each with the high bit forced on.
            iPw = Convert.ToInt32(Convert.ToChar(Pw.Substring(j, 1))) Or 128

            iST = Convert.ToInt32(Convert.ToChar(ST.Substring(I, 1)))
DeNovo:
            ' XOR is repeated until the result avoids 0–30 and 128–158; j advances only once per
            ' input character.
            LR = iST Xor iPw
            If LR < 31 Then
                'repete
                iST = 128 + LR
                GoTo DeNovo
            ElseIf LR > 127 And LR < 159 Then
                'repete
                iST = LR - 128
                GoTo DeNovo
            End If
            j += 1
            Res = Res + Convert.ToChar(LR)
        Next I
        Return Res
    End Function
End Module
