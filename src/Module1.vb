' Runs one acquisition through an AgL453x digitizer driver and saves the fetched voltage samples
' to results.csv, one value per line. Main prints identity details, initializes a session,
' configures channels 1 and 2, acquisition, arm and trigger, then initiates and waits before
' fetching. Any exception is printed, and the session is closed afterwards only if it was
' initialized. After a successful run, ReadInstrumentError drains the driver's error queue until
' it reports code 0.
Imports System.IO
Imports Agilent.AgL453x.Interop
Module Module1

    Sub Main()
        Dim digi As AgL453x = New AgL453x
        Try
            Console.Write("Identifier:  " & digi.Identity.Identifier)
            Console.WriteLine("  Revision: " & digi.Identity.Revision)
            Console.WriteLine("Description: " & digi.Identity.Description)
            digi.Initialize("TCPIP0::<IP or hostname>::INSTR", True, True, "Simulate=true")
            Console.Write("InstrumentModel: " & digi.Identity.InstrumentModel)
            Console.Write("  FirmwareRevision: " & digi.Identity.InstrumentFirmwareRevision)
            Console.WriteLine("  Serial#: " & digi.System.SerialNumber)
            digi.Channel.Configure("1,2", 16.0, AgL453xCouplingEnum.AgL453xCouplingAc, AgL453xChannelFilterEnum.AgL453xChannelFilter20MHZ)
            digi.Acquisition.Configure(2000000, 20000, 0, 10, 0.0, 0.0)
            digi.Arm.SetSource(AgL453xArmSourceEnum.AgL453xArmImmediate, 1)
            digi.Trigger.Source = AgL453xTriggerSourceEnum.AgL453xTriggerInternal
            digi.Measurement.Initiate()
            ' Initiate only starts the measurement, so this wait has to come before any fetch.
            digi.System.WaitForOperationComplete(2000)
            Console.WriteLine("Fetching the results....")
            Dim waveformList As Double() = digi.Waveform.FetchVoltageData("1,2", 0, 20000, "3", 10000)
            Console.WriteLine("Storing the results in results.csv file.")
            Dim file As System.IO.StreamWriter
            file = New System.IO.StreamWriter("results.csv")
            For I As Integer = 0 To waveformList.Length - 1
                file.WriteLine(waveformList(I))
            Next
            file.Close()
            Console.WriteLine("Done")
            ReadInstrumentError(digi)
        Catch ex As Exception
            Console.WriteLine()
            Console.WriteLine("Exception Error:")
            Console.WriteLine("  " & ex.Message)
        End Try


        ' Reached after both the success and the exception paths, so a session opened before a
        ' failure is still closed.
        If digi.Initialized Then
            Console.WriteLine()
            Console.WriteLine("Closing initialized driver...")
            digi.Close()
        End If

        Console.WriteLine()
        Console.Write("Done - Press Enter to Exit ")
        Console.ReadLine()

    End Sub


    Sub ReadInstrumentError(ByVal agDrvr As Ivi.Driver.Interop.IIviDriver)
        ' Seeded nonzero so the loop queries at least once; it stops only when the driver returns
        ' code 0.
        Dim errorCode As Object = 999
        Dim message As Object = Nothing
        Console.WriteLine()
        While (errorCode <> 0)
            agDrvr.Utility.ErrorQuery(errorCode, message)
            Console.WriteLine("ErrorQuery: {0}, {1}", errorCode, message)
        End While
    End Sub

End Module
