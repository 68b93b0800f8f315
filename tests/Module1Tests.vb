''' <summary>
''' Runs Module1.Main end to end against the simulated digitizer, checking its console output and
''' the results.csv it writes. Every fact goes through Run, so each sees a new working folder and
''' one Enter keypress, and no files carry over between facts.
''' </summary>
Public Class Module1Tests

    ' Runs Main in a fresh temporary folder with Enter pressed; returns what it printed.
    Private Shared Function Run(Optional resultsIsFolder As Boolean = False) As String
        Environment.CurrentDirectory = Directory.CreateTempSubdirectory().FullName
        ' A folder with the file's name makes writing results.csv fail, which drives Main into its
        ' exception and close path.
        If resultsIsFolder Then Directory.CreateDirectory("results.csv")
        Dim output As New StringWriter
        Console.SetIn(New StringReader(vbLf))
        Console.SetOut(output)
        Module1.Main()
        Return output.ToString()
    End Function

    <Fact>
    Sub IdentityIsPrintedBeforeAndAfterInitialize()
        Assert.Matches("Identifier: .+\nDescription: .+\nInstrumentModel: .+Serial#: ", Run())
    End Sub

    <Fact>
    Sub BothChannelsAreStoredInResultsCsv()
        Assert.Contains("Done" & vbLf, Run())
        Dim volts = File.ReadAllLines("results.csv").Select(AddressOf Double.Parse)
        Assert.Equal(40000, volts.Count())
        Assert.InRange(volts.Max(Function(v) Math.Abs(v)), 0.1, 8)
    End Sub

    <Fact>
    Sub ErrorQueueIsReadUntilCodeZero()
        Assert.Contains(vbLf & "ErrorQuery: 0, ", Run())
    End Sub

    <Fact>
    Sub FailureIsReportedAndInitializedDriverClosed()
        Assert.Matches("\nException Error:\n  .+\n\nClosing initialized driver...\n\nDone - Press Enter to Exit $", Run(True))
    End Sub

End Class
