' Stand-ins for the interop of the IVI driver and the digitizer's driver, only the members Example1 calls:
' AgL453x runs a simulated instrument, as with Simulate=true, and serves as most of its own parts.
Namespace Global.Ivi.Driver.Interop

    Public Interface IIviDriver
        ReadOnly Property Utility As IIviDriverUtility
    End Interface

    Public Interface IIviDriverUtility
        Sub ErrorQuery(ByRef ErrorCode As Integer, ByRef ErrorMessage As String)
    End Interface

End Namespace

Public Enum AgL453xCouplingEnum
    AgL453xCouplingAc
End Enum

Public Enum AgL453xChannelFilterEnum
    AgL453xChannelFilter20MHZ
End Enum

Public Enum AgL453xArmSourceEnum
    AgL453xArmImmediate
End Enum

Public Enum AgL453xTriggerSourceEnum
    AgL453xTriggerInternal
End Enum

Public Class AgL453x
    Implements IIviDriver, IIviDriverUtility

    Public ReadOnly Identity As AgL453x = Me
    Public ReadOnly System As AgL453x = Me
    Public ReadOnly Arm As AgL453x = Me
    Public ReadOnly Trigger As AgL453x = Me
    Public ReadOnly Measurement As AgL453x = Me
    Public ReadOnly Waveform As AgL453x = Me
    Public ReadOnly Property Utility As IIviDriverUtility = Me Implements IIviDriver.Utility
    Public ReadOnly Channel As New AgL453xChannel
    Public ReadOnly Acquisition As New AgL453xAcquisition
    Public ReadOnly Identifier As String = "simulated"
    Public ReadOnly Revision As String = "simulated"
    Public ReadOnly Description As String = "simulated driver"
    Public ReadOnly InstrumentModel As String = "simulated"
    Public ReadOnly InstrumentFirmwareRevision As String = "simulated"
    Public ReadOnly SerialNumber As String = "simulated"
    Public Source As AgL453xTriggerSourceEnum
    Public ReadOnly Property Initialized As Boolean

    Public Sub Initialize(ResourceName As String, IdQuery As Boolean, Reset As Boolean, OptionString As String)
        _Initialized = True
    End Sub

    Public Sub Close()
        _Initialized = False
    End Sub

    ' The simulated instrument is armed, triggered and done at once.
    Public Sub SetSource(Source As AgL453xArmSourceEnum, Count As Integer)
    End Sub

    Public Sub Initiate()
    End Sub

    Public Sub WaitForOperationComplete(MaxTimeMilliseconds As Integer)
    End Sub

    ' Per channel in turn, PointCount points of a 1 kHz sine wave of half the range, at the sample rate.
    Public Function FetchVoltageData(ChannelList As String, FirstPoint As Long, PointCount As Long, ParamArray Unused() As Object) As Double()
        Dim data(ChannelList.Split(","c).Length * PointCount - 1) As Double
        For i As Long = 0 To data.Length - 1
            data(i) = Channel.Range / 2 * Math.Sin(2 * Math.PI * 1000 * (i Mod PointCount) / Acquisition.SampleRate)
        Next
        Return data
    End Function

    ' The simulated instrument queues no errors.
    Public Sub ErrorQuery(ByRef ErrorCode As Integer, ByRef ErrorMessage As String) Implements IIviDriverUtility.ErrorQuery
        ErrorCode = 0
        ErrorMessage = "no error"
    End Sub
End Class

Public Class AgL453xChannel
    Friend Range As Double

    Public Sub Configure(ChannelList As String, Range As Double, Coupling As AgL453xCouplingEnum, Filter As AgL453xChannelFilterEnum)
        Me.Range = Range
    End Sub
End Class

Public Class AgL453xAcquisition
    Friend SampleRate As Double

    Public Sub Configure(SampleRate As Double, ParamArray Unused() As Object)
        Me.SampleRate = SampleRate
    End Sub
End Class
