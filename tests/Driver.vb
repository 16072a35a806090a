' Windows Forms under Mono wants one UI thread, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Drives the real frmMain as a user would.
''' </summary>
Public Module Driver

    Public Function OpenForm() As frmMain
        Dim form As New frmMain
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>
    ''' Runs the action and answers the dialogs it opens: each InputBox takes the next answer, each
    ''' message box is closed. Returns the texts of the message boxes.
    ''' </summary>
    Public Function Answering(ByVal action As Action, ByVal ParamArray answers As String()) As List(Of String)
        Dim messages As New List(Of String)
        Dim pending As New Queue(Of String)(answers)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim dialog As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault(Function(f) Not TypeOf f Is frmMain)
                If dialog Is Nothing Then Return
                Dim field As TextBox = dialog.Controls.OfType(Of TextBox)().FirstOrDefault()
                If field IsNot Nothing Then
                    field.Text = pending.Dequeue()
                    dialog.DialogResult = DialogResult.OK
                Else
                    messages.Add(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
                    dialog.Close()
                End If
            End Sub
        timer.Start()
        action()
        timer.Dispose()
        Return messages
    End Function

End Module
