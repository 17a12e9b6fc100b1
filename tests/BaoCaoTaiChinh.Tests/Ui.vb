''' <summary>
''' Runs a test's steps on one STA thread, as the program's own thread would, and answers the modal
''' windows that open meanwhile: a message box is recorded and answered with Answer; any other
''' dialog is handed once to OnDialog, from the dialog's own loop, so that a test can fill and
''' click it. The windows are hidden (not closed, which would end the program) afterwards.
''' </summary>
Public Class Ui
    Public Shared Messages As New List(Of String)
    Public Shared Answer As DialogResult = DialogResult.OK
    Public Shared OnDialog As Action(Of Form)
    Private Shared ReadOnly Seen As New HashSet(Of Form)

    Public Shared Sub Run(ByVal steps As Action)
        Messages.Clear()
        Dim err As Exception = Nothing
        Dim t As New Thread(Sub()
                                Dim timer As New System.Windows.Forms.Timer With {.Interval = 100}
                                AddHandler timer.Tick, AddressOf Tick
                                timer.Start()
                                Try
                                    steps()
                                Catch ex As Exception
                                    err = ex
                                End Try
                                timer.Stop()
                                For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
                                    f.Hide()
                                Next
                            End Sub)
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        t.Join()
        Answer = DialogResult.OK
        OnDialog = Nothing
        If err IsNot Nothing Then Throw New Exception(err.Message, err)
    End Sub

    Private Shared Sub Tick(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Visible OrElse Seen.Contains(f) Then Continue For
            If f.GetType().Name = "MessageBoxForm" Then
                Seen.Add(f)
                Messages.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                Dim buttons = f.Controls.OfType(Of Button)().ToList()
                Dim b As Button = If(buttons.FirstOrDefault(Function(x) x.Text.Replace("&", "") = Answer.ToString()), buttons.First())
                b.PerformClick()
            ElseIf f.Modal AndAlso OnDialog IsNot Nothing Then
                Seen.Add(f)
                f.BeginInvoke(OnDialog, f)
            End If
        Next
    End Sub
End Class
