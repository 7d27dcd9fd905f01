' Stand-in for the Native Wifi wrapper library that the control imports: a client of the
' Windows Native Wifi API (wlanapi.dll) with the members that the control calls.
Public Class WlanClient
    Private ReadOnly clientHandle As IntPtr

    Public Sub New()
        Dim negotiatedVersion As UInteger
        Wlan.ThrowIfError(Wlan.WlanOpenHandle(2, IntPtr.Zero, negotiatedVersion, clientHandle))
    End Sub

    ''' <summary>
    ''' Each read of this property builds new WlanInterface objects in this stub, while the Native
    ''' Wifi wrapper library keeps one object per interface GUID and returns that same object again.
    ''' </summary>
    Public ReadOnly Property Interfaces() As WlanInterface()
        Get
            Dim list As IntPtr
            Wlan.ThrowIfError(Wlan.WlanEnumInterfaces(clientHandle, IntPtr.Zero, list))
            Dim infos As Wlan.WlanInterfaceInfo() = Wlan.ReadList(Of Wlan.WlanInterfaceInfo)(list)
            Dim result(infos.Length - 1) As WlanInterface
            For i As Integer = 0 To infos.Length - 1
                result(i) = New WlanInterface(Me, infos(i).interfaceGuid)
            Next
            Return result
        End Get
    End Property

    Public Class WlanInterface
        Private ReadOnly client As WlanClient
        Private interfaceGuid As Guid

        Friend Sub New(ByVal client As WlanClient, ByVal interfaceGuid As Guid)
            Me.client = client
            Me.interfaceGuid = interfaceGuid
        End Sub

        ' Opcode 6 of WlanQueryInterface.
        Public ReadOnly Property InterfaceState() As Wlan.WlanInterfaceState
            Get
                Return Query(6, Function(data) CType(Marshal.ReadInt32(data), Wlan.WlanInterfaceState))
            End Get
        End Property

        ' Opcode 7 of WlanQueryInterface.
        Public ReadOnly Property CurrentConnection() As Wlan.WlanConnectionAttributes
            Get
                Return Query(7, Function(data) Marshal.PtrToStructure(Of Wlan.WlanConnectionAttributes)(data))
            End Get
        End Property

        Public Function GetAvailableNetworkList(ByVal flags As Wlan.WlanGetAvailableNetworkFlags) As Wlan.WlanAvailableNetwork()
            Dim list As IntPtr
            Wlan.ThrowIfError(Wlan.WlanGetAvailableNetworkList(client.clientHandle, interfaceGuid, flags, IntPtr.Zero, list))
            Return Wlan.ReadList(Of Wlan.WlanAvailableNetwork)(list)
        End Function

        Private Function Query(Of T)(ByVal opCode As Integer, ByVal read As Func(Of IntPtr, T)) As T
            Dim dataSize As Integer
            Dim data As IntPtr
            Dim opcodeValueType As Integer
            Wlan.ThrowIfError(Wlan.WlanQueryInterface(client.clientHandle, interfaceGuid, opCode, IntPtr.Zero, dataSize, data, opcodeValueType))
            Try
                Return read(data)
            Finally
                Wlan.WlanFreeMemory(data)
            End Try
        End Function
    End Class
End Class
