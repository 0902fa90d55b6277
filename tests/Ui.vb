''' <summary>
''' Answers the modal dialogs that the code opens (message boxes, input boxes, dialogs of its own)
''' in the order given, and keeps the text of each.
''' </summary>
Public Class Dialogs
    Implements IDisposable

    Public ReadOnly Texts As New List(Of String)
    Private ReadOnly answers As New Queue(Of Object)
    Private WithEvents pollTimer As New Timer With {.Interval = 50}

    ''' <param name="answersInOrder">A DialogResult to close a dialog with, or a String to type
    ''' into its text box before OK; OK when they run out.</param>
    Public Sub New(ParamArray answersInOrder() As Object)
        For Each answer In answersInOrder
            answers.Enqueue(answer)
        Next
        pollTimer.Start()
    End Sub

    Private Sub AnswerOpenDialogs() Handles pollTimer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal AndAlso f.Visible AndAlso f.DialogResult = DialogResult.None).ToList()
            Dim messageField = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            Dim reply As Object = If(answers.Count > 0, answers.Dequeue(), DialogResult.OK)
            Texts.Add(If(messageField IsNot Nothing, messageField.GetValue(dialog), String.Join(" ", AllControls(dialog).OfType(Of Label).Select(Function(l) l.Text))))
            If TypeOf reply Is String Then
                AllControls(dialog).First(Function(c) c.Visible AndAlso (TypeOf c Is TextBox OrElse TypeOf c Is ComboBox AndAlso CType(c, ComboBox).DropDownStyle <> ComboBoxStyle.DropDownList)).Text = reply
                If dialog.AcceptButton IsNot Nothing Then
                    dialog.AcceptButton.PerformClick()
                    Continue For
                End If
                reply = DialogResult.OK
            End If
            dialog.DialogResult = reply
        Next
    End Sub

    Public ReadOnly Property Last As String
        Get
            Return Texts.LastOrDefault()
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        pollTimer.Dispose()
    End Sub

    Public Shared Function AllControls(parent As Control) As IEnumerable(Of Control)
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function
End Class

''' <summary>
''' Drives a screen as its user would: private handlers, keys, waiting for the screen.
''' </summary>
Public Module Ui

    Public Function Run(target As Object, method As String, ParamArray args() As Object) As Object
        Return target.GetType().GetMethod(method, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function

    Public Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(target)
    End Function

    Public Sub SetField(target As Object, name As String, value As Object)
        target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).SetValue(target, value)
    End Sub

    ''' <summary>Presses and releases a key in a control, through its KeyDown and KeyUp events.</summary>
    Public Sub Press(control As Control, key As Keys)
        Dim raise = Sub(name As String) GetType(Control).GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {New KeyEventArgs(key)})
        raise("OnKeyDown")
        raise("OnKeyUp")
    End Sub

    ''' <summary>Lets the screen work until the condition holds, at most the given seconds.</summary>
    Public Function WaitFor(condition As Func(Of Boolean), Optional seconds As Double = 10) As Boolean
        Dim until = Now.AddSeconds(seconds)
        While Not condition() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return condition()
    End Function

    Public Function Scalar(sql As String) As Object
        Dim table = Jn63Krt.GetDatatable(sql)
        Return If(table.Rows.Count = 0, Nothing, table(0)(0))
    End Function

End Module
