Namespace My

    Partial Friend Class MyApplication

        ''' <summary>
        ''' The first command-line argument names the screen to open; with none, the reporting screen opens.
        ''' </summary>
        Protected Overrides Sub OnCreateMainForm()
            Select Case If(CommandLineArgs.Count = 0, "", CommandLineArgs(0))
                Case "FloorLayout"
                    Me.MainForm = Global.Jn63Krt.FloorLayout
                Case "WeightSampling"
                    Me.MainForm = Global.Jn63Krt.WeightSampling
                Case "ClientesManagementView"
                    Me.MainForm = Global.Jn63Krt.ClientesManagementView
                Case "FrmPengurus"
                    Me.MainForm = Global.Jn63Krt.FrmPengurus
                Case Else
                    Me.MainForm = Global.Jn63Krt.ROTLabelPrintManager
            End Select
        End Sub

    End Class

End Namespace
