Imports System.Management

''' <summary>
''' Hardware fingerprint of this computer: the IDs chosen by the Use... fields are read through WMI
''' and hashed into ReturnLength hexadecimal characters. An ID that cannot be read counts as empty.
''' </summary>
Public Class fp
    Public UseCpuID As Boolean
    Public UseBiosID As Boolean
    Public UseDiskID As Boolean
    Public UseBaseID As Boolean
    Public UseVideoID As Boolean
    Public UseMacID As Boolean
    Public ReturnLength As Integer = 16

    Public ReadOnly Property Value() As String
        Get
            Dim sIDs As String = ""
            If UseCpuID Then sIDs = sIDs & ReadID("Win32_Processor", "ProcessorId")
            If UseBiosID Then sIDs = sIDs & ReadID("Win32_BIOS", "SerialNumber")
            If UseDiskID Then sIDs = sIDs & ReadID("Win32_DiskDrive", "SerialNumber")
            If UseBaseID Then sIDs = sIDs & ReadID("Win32_BaseBoard", "SerialNumber")
            If UseVideoID Then sIDs = sIDs & ReadID("Win32_VideoController", "PNPDeviceID")
            If UseMacID Then sIDs = sIDs & ReadID("Win32_NetworkAdapterConfiguration", "MACAddress")

            Dim bytHash() As Byte = Security.Cryptography.SHA256.Create().ComputeHash(Text.Encoding.UTF8.GetBytes(sIDs))
            Return Left(BitConverter.ToString(bytHash).Replace("-", ""), ReturnLength)
        End Get
    End Property

    ''' <summary>
    ''' The first instance of the WMI class that has the property gives the ID.
    ''' </summary>
    Private Function ReadID(ByVal sWmiClass As String, ByVal sProperty As String) As String
        Try
            For Each oInstance As ManagementObject In New ManagementClass(sWmiClass).GetInstances()
                If oInstance(sProperty) IsNot Nothing Then Return oInstance(sProperty).ToString
            Next
        Catch ex As Exception
        End Try
        Return ""
    End Function
End Class
