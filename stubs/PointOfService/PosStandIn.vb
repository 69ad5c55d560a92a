' Stands in for POS for .NET (Microsoft.PointOfService), the device library of a receipt printer,
' with only the members the ticket program calls. PosExplorer finds the devices whose logical names
' are listed, separated by ";", under the appSettings key "PosStandIn.Devices" of the host's config.
' Such a PosPrinter appends every line PrintNormal and PrintBarCode receive to the text file
' <logical name>.txt in the folder of the key "PosStandIn.Folder" (default: the program's folder).

Public NotInheritable Class DeviceType
    Public Const PosPrinter As String = "PosPrinter"
End Class

Public Enum ErrorCode
    Success = 0
    Closed = 101
    Claimed = 102
    NoService = 104
    Disabled = 105
    Illegal = 106
    Failure = 111
End Enum

Public Enum PrinterStation
    None = 0
    Journal = 1
    Receipt = 2
    Slip = 4
End Enum

Public Enum BarCodeSymbology
    QRCode = 204
End Enum

Public Enum BarCodeTextPosition
    None = -11
    Above = -12
    Below = -13
End Enum

Public Class PosControlException
    Inherits Exception

    Public ReadOnly Property ErrorCode As ErrorCode

    Public Sub New(message As String, errorCode As ErrorCode)
        MyBase.New(message)
        Me.ErrorCode = errorCode
    End Sub
End Class

Public Class DeviceInfo
    Public ReadOnly Property Type As String
    Public ReadOnly Property LogicalNames As String()

    Friend Sub New(type As String, logicalName As String)
        Me.Type = type
        Me.LogicalNames = {logicalName}
    End Sub
End Class

Public Class PosExplorer

    Private Shared Function Configured() As List(Of DeviceInfo)
        Dim names As String = If(Configuration.ConfigurationManager.AppSettings("PosStandIn.Devices"), "")
        Return names.Split(";"c).Select(Function(n) n.Trim()).Where(Function(n) n <> "") _
                    .Select(Function(n) New DeviceInfo(DeviceType.PosPrinter, n)).ToList()
    End Function

    Public Function GetDevices(type As String) As List(Of DeviceInfo)
        Return Configured().Where(Function(d) d.Type = type).ToList()
    End Function

    ''' <summary>Nothing when no configured device of that type has the logical name.</summary>
    Public Function GetDevice(type As String, logicalName As String) As DeviceInfo
        Return GetDevices(type).FirstOrDefault(Function(d) d.LogicalNames.Contains(logicalName))
    End Function

    Public Function CreateInstance(device As DeviceInfo) As Object
        Return New PosPrinter(device.LogicalNames(0))
    End Function
End Class

Public Class PosPrinter
    Private ReadOnly name As String
    Private opened, claimed, enabled As Boolean

    Public Property RecLineSpacing As Integer = 30
    Public ReadOnly Property RecLineHeight As Integer = 24
    Public ReadOnly Property CapRecBarCode As Boolean = True

    Friend Sub New(logicalName As String)
        name = logicalName
    End Sub

    Public Sub Open()
        opened = True
    End Sub

    Public Sub Claim(timeout As Integer)
        If Not opened Then Throw New PosControlException("The device is not open.", ErrorCode.Closed)
        claimed = True
    End Sub

    Public Property DeviceEnabled As Boolean
        Get
            Return enabled
        End Get
        Set(value As Boolean)
            If value AndAlso Not claimed Then Throw New PosControlException("The device is not claimed.", ErrorCode.Illegal)
            enabled = value
        End Set
    End Property

    Public Sub Release()
        claimed = False
        enabled = False
    End Sub

    Public Sub Close()
        Release()
        opened = False
    End Sub

    Public Sub PrintNormal(station As PrinterStation, data As String)
        Append(data)
    End Sub

    Public Sub PrintBarCode(station As PrinterStation, data As String, symbology As BarCodeSymbology, height As Integer, width As Integer, alignment As Integer, textPosition As BarCodeTextPosition)
        Append(String.Format("[{0} {1}x{2}] {3}", symbology, width, height, data) & vbCrLf)
    End Sub

    Private Sub Append(data As String)
        If Not enabled Then Throw New PosControlException("The device is not enabled.", ErrorCode.Disabled)
        Dim folder As String = Configuration.ConfigurationManager.AppSettings("PosStandIn.Folder")
        If String.IsNullOrEmpty(folder) Then folder = AppDomain.CurrentDomain.BaseDirectory
        Directory.CreateDirectory(folder)
        File.AppendAllText(Path.Combine(folder, name & ".txt"), data)
    End Sub
End Class
