' A stand-in for BarTender, the label printing program, which the reporting screen asks to print
' a pallet label. It prints nothing: it records each command line it is given, and the label line
' of the data file that the command names (/d=), in BarTender.log in the working folder.
<ProgId("BarTender.Application")>
Public Class Application

    Public Sub CommandLine(ByVal command As String)
        Dim dataFile As String = Regex.Match(command, "/d=(\S+)").Groups(1).Value
        Dim lines As String() = File.ReadAllLines(dataFile)
        File.AppendAllLines("BarTender.log", {command, lines(lines.Length - 1)})
    End Sub

End Class
