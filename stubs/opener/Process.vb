' Stand-in for the shell's open behind Process.Start(folder): Mono 6.8 finds the desktop's opener
' (xdg-open) on PATH but never starts it, and throws instead. This hands the path to the opener
' found first on PATH (stubs/opener/xdg-open, put there by the start command), as the Windows shell
' hands a folder to Explorer. Compiled into TISS by a Compile item.
Namespace Global.System.Diagnostics

    Public Class Process
        Public Shared Sub Start(ByVal fileName As String)
            Global.Microsoft.VisualBasic.Interaction.Shell("xdg-open """ & fileName & """", Global.Microsoft.VisualBasic.AppWinStyle.NormalFocus)
        End Sub
    End Class

End Namespace
