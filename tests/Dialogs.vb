Imports System.Collections.Generic
Imports System.Linq
Imports System.Reflection

''' <summary>
''' Answers the modal dialogs that a handler opens, as a user would. A WinForms timer made on the
''' test's thread ticks inside their modal loop: each message box is noted as "caption: text" and
''' closed with Answer; any other modal form is handed to OnForm.
''' </summary>
Public NotInheritable Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As DialogResult = DialogResult.OK
    Public OnForm As Action(Of Form)
    Private ReadOnly answered As New HashSet(Of Form)
    Private busy As Boolean
    Private WithEvents timer As New Timer() With {.Interval = 20}

    Public Sub New()
        timer.Start()
    End Sub

    Private Sub timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles timer.Tick
        For Each form As Form In Application.OpenForms.Cast(Of Form)().ToList()
            If Not form.Visible OrElse Not form.Modal OrElse answered.Contains(form) Then Continue For
            If form.GetType().Name = "MessageBoxForm" Then
                answered.Add(form)
                Messages.Add(form.Text & ": " & CStr(form.GetType().GetField("msgbox_text", BindingFlags.Instance Or BindingFlags.NonPublic).GetValue(form)))
                form.DialogResult = Answer
            ElseIf OnForm IsNot Nothing AndAlso Not busy Then
                ' Done from the form's own loop, so that the timer ticks for the dialogs it opens.
                busy = True
                form.BeginInvoke(New Action(Sub()
                                                OnForm(form)
                                                busy = False
                                            End Sub))
            End If
        Next
    End Sub

    ''' <summary>Runs the window's pending events, such as Shown after Show.</summary>
    Public Shared Sub Pump()
        For i As Integer = 1 To 10
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        timer.Dispose()
    End Sub
End Class
