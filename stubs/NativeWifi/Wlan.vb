' Stand-in for the Native Wifi wrapper library that the control imports: the types and
' calls of the Windows Native Wifi API (wlanapi.dll) that the control uses, written from
' wlanapi.h. Where wlanapi.dll is absent, New WlanClient() throws.
Public Class Wlan

    Public Enum WlanInterfaceState
        NotReady = 0
        Connected = 1
        AdHocNetworkFormed = 2
        Disconnecting = 3
        Disconnected = 4
        Associating = 5
        Discovering = 6
        Authenticating = 7
    End Enum

    <Flags()>
    Public Enum WlanGetAvailableNetworkFlags
        ''' <summary>
        ''' Only the ad hoc flag is defined in this stub; the Native Wifi API also has the value 2,
        ''' which adds hidden networks that have manually configured profiles.
        ''' </summary>
        IncludeAllAdhocProfiles = 1
    End Enum

    Public Enum Dot11BssType
        Infrastructure = 1
        Independent = 2
        Any = 3
    End Enum

    Public Enum Dot11AuthAlgorithm
        IEEE80211_Open = 1
        IEEE80211_SharedKey = 2
        WPA = 3
        WPA_PSK = 4
        WPA_None = 5
        RSNA = 6
        RSNA_PSK = 7
        WPA3 = 8
        WPA3_SAE = 9
        OWE = 10
        WPA3_ENT = 11
    End Enum

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Friend Structure WlanInterfaceInfo
        Public interfaceGuid As Guid
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)> Public interfaceDescription As String
        Public isState As WlanInterfaceState
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure Dot11Ssid
        Public SSIDLength As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=32)> Public SSID As Byte()
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure WlanAssociationAttributes
        Public dot11Ssid As Dot11Ssid
        Public dot11BssType As Dot11BssType
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=6)> Public dot11Bssid As Byte()
        Public dot11PhyType As Integer
        Public dot11PhyIndex As UInteger
        Public wlanSignalQuality As UInteger
        Public rxRate As UInteger
        Public txRate As UInteger
    End Structure

    <StructLayout(LayoutKind.Sequential)>
    Public Structure WlanSecurityAttributes
        Public securityEnabled As Boolean
        Public oneXEnabled As Boolean
        Public dot11AuthAlgorithm As Dot11AuthAlgorithm
        Public dot11CipherAlgorithm As Integer
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure WlanConnectionAttributes
        Public isState As WlanInterfaceState
        Public wlanConnectionMode As Integer
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)> Public profileName As String
        Public wlanAssociationAttributes As WlanAssociationAttributes
        Public wlanSecurityAttributes As WlanSecurityAttributes
    End Structure

    <StructLayout(LayoutKind.Sequential, CharSet:=CharSet.Unicode)>
    Public Structure WlanAvailableNetwork
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=256)> Public profileName As String
        Public dot11Ssid As Dot11Ssid
        Public dot11BssType As Dot11BssType
        Public numberOfBssids As UInteger
        Public networkConnectable As Boolean
        Public wlanNotConnectableReason As UInteger
        Public numberOfPhyTypes As UInteger
        <MarshalAs(UnmanagedType.ByValArray, SizeConst:=8)> Public dot11PhyTypes As Integer()
        Public morePhyTypes As Boolean
        Public wlanSignalQuality As UInteger
        Public securityEnabled As Boolean
        Public dot11DefaultAuthAlgorithm As Dot11AuthAlgorithm
        Public dot11DefaultCipherAlgorithm As Integer
        Public flags As UInteger
        Public reserved As UInteger
    End Structure

    <DllImport("wlanapi.dll")>
    Friend Shared Function WlanOpenHandle(ByVal clientVersion As UInteger, ByVal reserved As IntPtr, ByRef negotiatedVersion As UInteger, ByRef clientHandle As IntPtr) As Integer
    End Function

    <DllImport("wlanapi.dll")>
    Friend Shared Function WlanEnumInterfaces(ByVal clientHandle As IntPtr, ByVal reserved As IntPtr, ByRef interfaceList As IntPtr) As Integer
    End Function

    <DllImport("wlanapi.dll")>
    Friend Shared Function WlanQueryInterface(ByVal clientHandle As IntPtr, ByRef interfaceGuid As Guid, ByVal opCode As Integer, ByVal reserved As IntPtr, ByRef dataSize As Integer, ByRef data As IntPtr, ByRef opcodeValueType As Integer) As Integer
    End Function

    <DllImport("wlanapi.dll")>
    Friend Shared Function WlanGetAvailableNetworkList(ByVal clientHandle As IntPtr, ByRef interfaceGuid As Guid, ByVal flags As WlanGetAvailableNetworkFlags, ByVal reserved As IntPtr, ByRef networkList As IntPtr) As Integer
    End Function

    <DllImport("wlanapi.dll")>
    Friend Shared Sub WlanFreeMemory(ByVal memory As IntPtr)
    End Sub

    ' A non-zero return code of the API is a Win32 error code.
    Friend Shared Sub ThrowIfError(ByVal code As Integer)
        If code <> 0 Then
            Throw New Win32Exception(code)
        End If
    End Sub

    ' Reads a list that the API returned (DWORD count, DWORD index, then the items from
    ' offset 8) and frees it.
    Friend Shared Function ReadList(Of T)(ByVal list As IntPtr) As T()
        Try
            Dim items(Marshal.ReadInt32(list) - 1) As T
            For i As Integer = 0 To items.Length - 1
                items(i) = Marshal.PtrToStructure(Of T)(New IntPtr(list.ToInt64() + 8 + i * Marshal.SizeOf(Of T)()))
            Next
            Return items
        Finally
            WlanFreeMemory(list)
        End Try
    End Function
End Class
