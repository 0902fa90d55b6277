Imports System.Collections.ObjectModel

Public Class StartTests

    <Test>
    Public Sub EachScreenOpensFromTheStartAndCloses()
        ' An empty entry stands for starting with no command-line argument, which must open
        ' ROTLabelPrintManager; any other entry is passed as the only argument and must name the
        ' opened form's type.
        For Each screen In {"", "FloorLayout", "WeightSampling", "ClientesManagementView", "FrmPengurus"}
            Dim application As New Jn63Krt.My.MyApplication()
            ' The property is not public, so reflection writes it.
            GetType(ApplicationServices.ConsoleApplicationBase).GetProperty("InternalCommandLine", BindingFlags.NonPublic Or BindingFlags.Instance).
                SetValue(application, New ReadOnlyCollection(Of String)(If(screen = "", {}, {screen})))
            Run(application, "OnCreateMainForm")
            Dim form As Form = GetType(ApplicationServices.WindowsFormsApplicationBase).GetProperty("MainForm", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(application)
            Assert.AreEqual(If(screen = "", "ROTLabelPrintManager", screen), form.GetType().Name)
            form.Show()
            ' WaitFor pumps window messages for up to ten seconds, letting the form's load and
            ' show events run first.
            Assert.IsTrue(WaitFor(Function() form.Visible))
            form.Close()
            ' Closing a form shown modelessly disposes it.
            Assert.IsTrue(form.IsDisposed)
        Next
    End Sub

End Class
