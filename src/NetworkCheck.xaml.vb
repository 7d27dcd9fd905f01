Imports System.Management
Imports System.Runtime.InteropServices
Imports System.Net.NetworkInformation
Imports Microsoft.VisualBasic.Devices
Imports System.Net
Imports System.IO
Imports NativeWifi
Imports System.Text
Imports System.Windows.Controls

Public Class NetworkCheck
    Inherits UserControl


    Dim wifi As WlanClient
    Private mycomputer As Computer


    Sub New()
        InitializeComponent()

        Try
            ' Creation can fail where the WLAN API is unavailable. wifi then stays Nothing,
            ' updateStatus reads no Wi-Fi details and ScanWirelessForNetworks returns at once.
            wifi = New WlanClient()
        Catch ex As Exception
            ' probably not running windows XP SP2
        End Try

        Try
            ' updateStatus and runScan both read this object.
            mycomputer = New Microsoft.VisualBasic.Devices.Computer()
            AddHandler mycomputer.Network.NetworkAvailabilityChanged, AddressOf MyComputerNetwork_NetworkAvailabilityChanged
        Catch ex As Exception

        End Try
    End Sub

    Private _computerName As String

    Public ReadOnly Property ComputerName() As String
        Get
            Return _computerName
        End Get
    End Property

    Private Sub MyComputerNetwork_NetworkAvailabilityChanged(ByVal sender As System.Object, ByVal e As Microsoft.VisualBasic.Devices.NetworkAvailableEventArgs)
        updateStatus(e.IsNetworkAvailable)
    End Sub

    ' determine if the network is available
    <DllImport("wininet.dll")> _
    Private Shared Function InternetGetConnectedState(<Out()> ByRef Description As Integer, ByVal ReservedValue As Integer) As Boolean
    End Function

    ' DLL to retrieve MAC address
    <DllImport("iphlpapi.dll", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)> _
    Public Shared Function SendARP(ByVal DestIP As Integer, ByVal SrcIP As Integer, _
            ByVal pMacAddr() As Byte, ByRef PhyAddrLen As Integer) As Integer
    End Function

    Private _IPAddress As String
    ''' <summary>
    ''' This is True while no navigation is pending. It is set False before the WAN lookup and back
    ''' to True by WebBrowser1_Navigated.
    ''' </summary>
    Private browserLoadCompleted As Boolean = True

    Public ReadOnly Property IPAddress() As String
        Get
            ' The host is resolved again on every read, overwriting the cached field. The result
            ' can therefore differ from what updateStatus stored, including the "" it sets when
            ' the network is unavailable.
            _IPAddress = getIPAddress(Dns.GetHostName)
            Return _IPAddress
        End Get

    End Property

    Private _wanIP As String
    Public ReadOnly Property WanIP() As String
        Get
            Return _wanIP
        End Get
    End Property

    Private _gatewayIPAddress As String
    Public ReadOnly Property GatewayIPAddress() As String
        Get
            Return _gatewayIPAddress
        End Get
    End Property

    Private _routerSSID As String
    Public ReadOnly Property RouterSSID() As String
        Get
            Return _routerSSID
        End Get
    End Property

    Private _signalStrength As Integer = 0
    Public ReadOnly Property SignalStrength() As Integer
        Get
            Return _signalStrength
        End Get
    End Property

    Private _security As String
    Public ReadOnly Property Security() As String
        Get
            Return _security
        End Get
    End Property

    Public Enum connectionType
        Wired
        Wireless
        Disconnected
    End Enum

    Private _networkType As connectionType
    Public ReadOnly Property NetworkType() As connectionType
        Get
            Return _networkType
        End Get
    End Property

    Private _adapter As String
    Public ReadOnly Property Adapter() As String
        Get
            Return _adapter
        End Get
    End Property

    Private _macAddress As String
    Public ReadOnly Property MacAddress() As String
        Get
            Return _macAddress
        End Get
    End Property

    Private _routerMac As String
    Public ReadOnly Property RouterMacAddress() As String
        Get
            Return _routerMac
        End Get
    End Property

    Private _topImageName As String
    Public ReadOnly Property TopImageName() As String
        Get
            Return _topImageName
        End Get
    End Property

    Private _bottomImageName As String
    Public ReadOnly Property BottomImageName() As String
        Get
            Return _bottomImageName
        End Get
    End Property

    ''' <summary>
    ''' The collection is keyed by SSID and is replaced, not cleared, by each scan.
    ''' </summary>
    Private _wirelessNetworks As New Collection
    Public ReadOnly Property WirelessNetworks() As Collection
        Get
            Return _wirelessNetworks
        End Get
    End Property

    ' this method updates the network status object with the current network state
    Private Sub updateStatus(ByVal isNetworkAvailable As Boolean)

        ' get host name
        Dim hostName As String = Dns.GetHostName

        _computerName = mycomputer.Name

        ' get ipaddress
        _IPAddress = getIPAddress(hostName)

        ' get gateway IP, connection type, gateway IP from network interface
        Dim gatewayInterface As NetworkInterface = Nothing
        Dim upInterface As NetworkInterface = Nothing
        Dim networkInterfaceDescription As String = ""
        _gatewayIPAddress = ""

        ' cycle through network adapters.  compile the networkInterfaceDescription string.  find the first connected
        ' adapter
        For Each netif As NetworkInterface In NetworkInterface.GetAllNetworkInterfaces
            networkInterfaceDescription &= netif.Description & " (" & netif.NetworkInterfaceType.ToString & ")" & vbCrLf
            If netif.NetworkInterfaceType <> NetworkInterfaceType.Loopback AndAlso netif.NetworkInterfaceType <> NetworkInterfaceType.Tunnel Then
                If netif.OperationalStatus = OperationalStatus.Up Then
                    upInterface = netif
                    Try
                        Dim gwIpAddresses As GatewayIPAddressInformationCollection = netif.GetIPProperties.GatewayAddresses
                        If gwIpAddresses.Count > 0 Then
                            _gatewayIPAddress = gwIpAddresses(0).Address.ToString
                        End If
                    Catch ex As Exception

                    End Try

                    ' if we get a gateway address then we have found the one we want, otherwise
                    ' we will go on to the next loop  (The term loop doesn't normally apply to foreach loops.  In this instance we are
                    ' are possibly going through more than one iteration of the next statement.)
                    If _gatewayIPAddress <> "" And _gatewayIPAddress <> "0.0.0.0" Then
                        gatewayInterface = netif
                        Exit For
                    End If
                End If
            End If
        Next

        Dim isWireless As Boolean = False

        ' if gatewayInterface is nothing then we don't have a connected network
        If gatewayInterface Is Nothing Then
            If upInterface Is Nothing Then
                _networkType = connectionType.Disconnected
                _adapter = ""
            Else
                _adapter = upInterface.Description
                ' The type rests only on the connection name containing "wireless" in any letter
                ' case. Any other name counts as Wired, and then no Wi-Fi details are read below.
                If upInterface.Name.ToLower.Contains("wireless") Then
                    _networkType = connectionType.Wireless
                    isWireless = True
                Else
                    _networkType = connectionType.Wired
                End If
            End If

            ' we have a network connection
        Else
            _adapter = gatewayInterface.Description

            If gatewayInterface.Name.ToLower.Contains("wireless") Then
                _networkType = connectionType.Wireless
                isWireless = True
            Else
                _networkType = connectionType.Wired
            End If
        End If

        Dim oldMacAddress As String = _macAddress

        ' get MAC address
        Dim macAddressString As String = ""
        Try
            If gatewayInterface Is Nothing Then
                If upInterface Is Nothing Then
                    macAddressString = ""
                Else
                    ' The bytes become two-digit uppercase hex joined by colons, as in
                    ' 00:1A:2B:3C:4D:5E. An adapter with no physical address gives "".
                    For Each b As Byte In upInterface.GetPhysicalAddress.GetAddressBytes()
                        If macAddressString <> "" Then
                            macAddressString &= ":"
                        End If
                        macAddressString &= b.ToString("X2")
                    Next
                End If
            Else
                For Each b As Byte In gatewayInterface.GetPhysicalAddress.GetAddressBytes()
                    If macAddressString <> "" Then
                        macAddressString &= ":"
                    End If
                    macAddressString &= b.ToString("X2")
                Next
            End If

        Catch ex As Exception

        End Try


        _macAddress = macAddressString

        ' get router mac address
        Try
            If _gatewayIPAddress = "" Then
                _routerMac = ""
            Else
                Dim gwMacAddr As String = getMacAddress(_gatewayIPAddress)

                If gwMacAddr = "00:00:00:00:00:00" Then
                    _routerMac = ""
                Else
                    _routerMac = gwMacAddr
                End If
            End If
        Catch ex As Exception
            _routerMac = ""
        End Try

        ' get wireless information
        _signalStrength = 0
        ' These are reset on every run so that a wired or failed result shows no signal. A
        ' strength of 0 is what the image logic treats as no wireless reading.
        _security = ""
        If isWireless = True AndAlso wifi IsNot Nothing Then

            ' get wireless network info
            Dim connInfo As Wlan.WlanConnectionAttributes = getCurrentWirelessConnection()

            ' get ssid
            Try
                _routerSSID = connInfo.profileName
            Catch ex As Exception
                _routerSSID = ""
            End Try

            ' get signal strength
            Try
                ' If reading fails, it stays 0.
                _signalStrength = connInfo.wlanAssociationAttributes.wlanSignalQuality
            Catch ex As Exception

            End Try

            ' get security info
            Try
                _security = connInfo.wlanSecurityAttributes.dot11AuthAlgorithm.ToString
            Catch ex As Exception
                _security = ""
            End Try
        End If

        ' This processes pending window messages before the blocking HTTP request below.
        System.Windows.Forms.Application.DoEvents()

        ' if the network is connected set up the base images
        If isNetworkAvailable = True Then
            _topImageName = "topwiredconnectionok"
        Else
            _topImageName = "topnoconnection"
            _bottomImageName = "bottomnoconnection"
            _IPAddress = ""
        End If

        ' for a wireless connection set up the wireless strength images (overrides the above)
        If _signalStrength > 0 Then
            ' Signal quality is a percentage. For example, 65 gives topwirelessconnection3 and 15
            ' gives topwirelessconnection0. This overrides the top image chosen above, even when
            ' the network is reported unavailable.
            Select Case _signalStrength
                Case Is >= 80
                    _topImageName = "topwirelessconnection5"
                Case Is >= 70
                    _topImageName = "topwirelessconnection4"
                Case Is >= 60
                    _topImageName = "topwirelessconnection3"
                Case Is >= 40
                    _topImageName = "topwirelessconnection2"
                Case Is >= 20
                    _topImageName = "topwirelessconnection1"
                Case Is < 20
                    _topImageName = "topwirelessconnection0"
            End Select
            ' This value is provisional, because the WAN IP block below always sets the bottom
            ' image again.
            _bottomImageName = "bottomwirelessconnectionnointernet"
        End If

        _wanIP = ""

        ' if we have an Internet connection then get the wan IP
        If isNetworkAvailable = True AndAlso isInternetConnected() = True Then
            Try
                ' Assign variable here in thread because we get a cross-threading exception trying to
                ' read the Dispatcher's invoke_required property.
                browserLoadCompleted = False

                ' metrics will post anyway in this navigate call.
                checkInternetIP(False)

                If _wanIP <> "" Then
                    ' This runs only after the direct request produced a valid WAN IP. The second
                    ' call uses the default postMetrics True, which navigates WebBrowser1, and
                    ' that control belongs to the UI thread, hence the Dispatcher.Invoke. Invoke
                    ' returns once Navigate returns, not when the page has loaded;
                    ' WebBrowser1_Navigated sets browserLoadCompleted later.
                    Dispatcher.Invoke(Windows.Threading.DispatcherPriority.Normal, New checkInternetIPDelegate(AddressOf checkInternetIP))
                End If

            Catch ex As Exception

            End Try
        End If


        ' based on the WanIP set the bottom image
        If _wanIP = "" Then
            If isNetworkAvailable = True Then
                If isWireless = True Then
                    _bottomImageName = "bottomwirelessconnectionnointernet"
                Else
                    _bottomImageName = "bottomwiredconnectionnointernet"
                End If
            Else
                _bottomImageName = "bottomnoconnection"
            End If
        Else
            If isWireless = True Then
                _bottomImageName = "bottomwirelessconnectioninternet"
            Else
                _bottomImageName = "bottomwiredconnectioninternet"
            End If
        End If
    End Sub

    Public Delegate Sub checkInternetIPDelegate()
    Private Sub checkInternetIP(Optional ByVal postMetrics As Boolean = True)
        Dim url As String = "http://metrics.example/helpandsupport/psg/networkCheck.asp?"
        url &= "fromTool=YOUR_TOOL_ID"
        url &= "&GBU=" & getProductLine()
        If postMetrics = True Then
            Try
                Dim uri As New Uri(url)
                WebBrowser1.Navigate(uri)
            Catch ex As Exception

            End Try
        Else
            ' real mechanism to set WanIP
            Try
                Dim myRequest As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
                Dim myResponse As HttpWebResponse = CType(myRequest.GetResponse(), HttpWebResponse)
                Dim sr As StreamReader = New StreamReader(myResponse.GetResponseStream())
                _wanIP = sr.ReadToEnd()
                myResponse.Close()
                sr.Close()
                ' The +8 skips the six characters of "<BODY>" and the CRLF that must follow it,
                ' and the address is then read up to the next CRLF. For a body tag at index 40,
                ' reading starts at index 48.
                Dim pos As Integer = (_wanIP.IndexOf("<BODY>")) + 8
                _wanIP = _wanIP.Substring(pos, _wanIP.IndexOf(vbCrLf, pos) - pos)
                ' Parse serves only as a check. Any text that is not an IP address throws, and the
                ' Catch below resets _wanIP to "", so callers see either a parsable address or "".
                System.Net.IPAddress.Parse(_wanIP)
            Catch ex As Exception
                _wanIP = ""
            End Try
        End If
    End Sub

    Private Sub WebBrowser1_Navigated(ByVal sender As System.Object, ByVal e As System.Windows.Navigation.NavigationEventArgs)
        browserLoadCompleted = True
    End Sub


    ' get product line to pass into the URL when retrieving wan IP with metrics
    Private Function getProductLine() As String
        Dim pl As String = ""

        Try
            Dim query As String = "Select SystemFamily from MS_SystemInformation"

            Dim search As ManagementObjectSearcher = New ManagementObjectSearcher("root\wmi", query)

            For Each queryResult As ManagementObject In search.Get()
                pl = queryResult("SystemFamily")
                Exit For
            Next

        Catch ex As Exception

        End Try

        ' with the system family string grab just the product name
        If pl <> "" Then
            If pl.Length >= 11 Then
                ' This keeps the two characters at positions 9 and 10 of SystemFamily, so
                ' "ABCDEFGHIJKL" gives "JK". Shorter values are passed whole. Only the first WMI
                ' result is read, and on failure the value is "".
                pl = pl.Substring(9, 2)
            End If
        End If

        Return pl
    End Function

    ' return true if internet is connected
    Private Function isInternetConnected() As Boolean
        Dim dwConnectedStat As Integer
        ' Only the Boolean result is used; the connection flags written to dwConnectedStat are
        ' discarded.
        Return InternetGetConnectedState(dwConnectedStat, 0)
    End Function

    Public Sub resetBrowser()
        ' The Navigated wiring from the XAML applies only to the original browser, so the
        ' replacement must be made the Content and wired again here.
        WebBrowser1 = Nothing
        WebBrowser1 = New WebBrowser
        Content = WebBrowser1
        AddHandler WebBrowser1.Navigated, AddressOf WebBrowser1_Navigated
    End Sub

    ' initial run, get status and run the scan
    Public Sub runScan()
        updateStatus(mycomputer.Network.IsAvailable)
        ScanWirelessForNetworks()
    End Sub

    ' get MAC address from router
    Private Function getMacAddress(ByVal remoteIP As String) As String

        ' Declare Variables.
        Dim macAddressString As String

        Try
            Dim remoteIPAddress As System.Net.IPAddress
            Dim destIPDotNet() As Byte
            Dim destIPInt As Integer

            remoteIPAddress = System.Net.IPAddress.Parse(remoteIP)

            ' Initialize the MAC address receiving buffer.
            Dim pMacAddr(5) As Byte

            ' Make the .NET object usable.
            destIPDotNet = remoteIPAddress.GetAddressBytes
            destIPInt = System.BitConverter.ToInt32(destIPDotNet, 0)

            ' Get the MAC address.
            Dim macAddrLen As Integer = pMacAddr.Length
            ' The return code is not checked. The six-byte buffer starts zeroed, so a lookup that
            ' fills nothing yields "00:00:00:00:00:00", which updateStatus maps to "".
            SendARP(destIPInt, 0, pMacAddr, macAddrLen)

            ' Convert In MAC address into a string.
            macAddressString = ""

            For Each b As Byte In pMacAddr
                If macAddressString <> "" Then
                    macAddressString &= ":"
                End If
                macAddressString &= b.ToString("X2")
            Next

            Return macAddressString
        Catch ex As Exception

        End Try

        Return ""
    End Function

    ' Get current wifi connection information
    Private Function getCurrentWirelessConnection() As Wlan.WlanConnectionAttributes
        Dim connInfo As New Wlan.WlanConnectionAttributes

        ' get the currently connected profile name
        For Each wlanIface As WlanClient.WlanInterface In wifi.Interfaces
            ' Both the interface state and the connection state must be Connected, and with
            ' several such interfaces the last one wins. With none, the structure keeps its
            ' default values and profileName is Nothing.
            If wlanIface.InterfaceState = Wlan.WlanInterfaceState.Connected Then
                Try
                    Dim tempConnInfo As Wlan.WlanConnectionAttributes = wlanIface.CurrentConnection

                    If tempConnInfo.isState = Wlan.WlanInterfaceState.Connected Then
                        connInfo = tempConnInfo
                    End If
                Catch ex As Exception

                End Try
            End If
        Next

        Return connInfo

    End Function

    ' this class represents a wifi access point
    Public Class WirelessAccessPoint
        ''' <summary>
        ''' The fields are Protected Friend so that ScanWirelessForNetworks can fill them, while
        ''' outside code only reads the properties.
        ''' </summary>
        Protected Friend _SSID As String
        Public ReadOnly Property SSID() As String
            Get
                Return _SSID
            End Get
        End Property

        Protected Friend _signalQuality As String
        Public ReadOnly Property SignalQuality() As String
            Get
                Return _signalQuality
            End Get
        End Property

        Protected Friend _isSecure As Boolean
        Public ReadOnly Property IsSecure() As Boolean
            Get
                Return _isSecure
            End Get
        End Property

        Protected Friend _authentication As String
        Public ReadOnly Property Authentication() As String
            Get
                Return _authentication
            End Get
        End Property

        Public Enum wirelessNetworkType
            Infrastructure
            AdHoc
            Any
        End Enum

        Protected Friend _type As wirelessNetworkType
        Public ReadOnly Property Type() As wirelessNetworkType
            Get
                Return _type
            End Get
        End Property

        Protected Friend _isConnected As Boolean
        Public ReadOnly Property IsConnected() As Boolean
            Get
                Return _isConnected
            End Get
        End Property
    End Class

    ' Get list of available wifi networks
    Public Sub ScanWirelessForNetworks()

        ' This exits when WlanClient could not be created, which leaves the previous list
        ' unchanged.
        If wifi Is Nothing Then
            Exit Sub
        End If

        Try
            ' A new Collection replaces the old one instead of clearing it, so a caller holding
            ' the earlier WirelessNetworks reference keeps the old list. If an exception stops the
            ' scan, the entries added so far remain.
            _wirelessNetworks = Nothing
            _wirelessNetworks = New Collection()

            ' get information about current connection
            Dim currentProfileName As String = getCurrentWirelessConnection().profileName

            ' get information about available networks
            For Each wlanIface As WlanClient.WlanInterface In wifi.Interfaces
                Dim networks As Wlan.WlanAvailableNetwork() = wlanIface.GetAvailableNetworkList(Wlan.WlanGetAvailableNetworkFlags.IncludeAllAdhocProfiles)

                For Each network As Wlan.WlanAvailableNetwork In networks
                    ' Only SSIDLength bytes are decoded, as ASCII. Bytes above 0x7F become "?", so
                    ' such names can collide in the duplicate check below.
                    Dim ssid As String = Encoding.ASCII.GetString(network.dot11Ssid.SSID, 0, CInt(network.dot11Ssid.SSIDLength))

                    ' if no SSID then skip this network entry - this happens in the case of a connected wired adapter
                    ' here we just omit the wired connection from the available networks list
                    If ssid = "" Then
                        Continue For
                    End If

                    ' if this network record doesn't exist in the wireless network collection then make it otherwise skip it.
                    ' example - if you are using an ethernet wireless adapter and you have more than one wireless coneciton, the OS
                    ' reports more than one instance of the same SSID.  this screens out those pseudo-duplicate entries.
                    If Not _wirelessNetworks.Contains(ssid) Then
                        ' create network record and set properties
                        Dim ap As New WirelessAccessPoint()
                        ' The key is the SSID, and Visual Basic Collection keys compare without
                        ' regard to case. SSIDs that differ only in case therefore keep just the
                        ' first entry seen across all interfaces. The fields are set after Add
                        ' because the collection holds the object itself.
                        _wirelessNetworks.Add(ap, ssid)
                        ap._SSID = ssid
                        ap._signalQuality = network.wlanSignalQuality.ToString & "%"
                        Dim authentication As String = network.dot11DefaultAuthAlgorithm.ToString
                        If network.securityEnabled = True Then
                            ap._isSecure = True
                            ap._authentication = authentication
                        Else
                            ap._isSecure = False
                            ap._authentication = "N/A"
                        End If
                        Select Case network.dot11BssType
                            Case Wlan.Dot11BssType.Independent
                                ap._type = WirelessAccessPoint.wirelessNetworkType.AdHoc
                            Case Wlan.Dot11BssType.Infrastructure
                                ap._type = WirelessAccessPoint.wirelessNetworkType.Infrastructure
                            Case Else
                                ap._type = WirelessAccessPoint.wirelessNetworkType.Any
                        End Select

                        ' An entry is marked connected only when a current profile name exists, is
                        ' non-empty and equals this network's profile name.
                        If currentProfileName Is Nothing Then
                            ap._isConnected = False
                        Else
                            If currentProfileName = "" Then
                                ap._isConnected = False
                            Else
                                If network.profileName = currentProfileName Then
                                    ap._isConnected = True
                                Else
                                    ap._isConnected = False
                                End If
                            End If
                        End If

                    End If

                Next
            Next
        Catch ex As Exception

        End Try

    End Sub

    ' return IpAddress for a given host
    Private Function getIPAddress(ByVal host As String) As String

        Dim hostIPAddress As String = ""

        Try

            ' get host entry from host name
            Dim hosts() As System.Net.IPAddress = System.Net.Dns.GetHostAddresses(host)

            ' in case the system has more than one ip address in the case of wireless adapters, runs throuh
            ' until it hits the first IPv4 address
            For Each h As System.Net.IPAddress In hosts
                ' This returns the first IPv4 address, or "" when the lookup fails or the host has
                ' only IPv6 addresses.
                If h.AddressFamily = System.Net.Sockets.AddressFamily.InterNetwork Then
                    hostIPAddress = h.ToString
                    Exit For
                End If
            Next

        Catch ex As Exception

        End Try

        Return hostIPAddress

    End Function

    ' launch the browser to configure the router
    Public Sub ConfigureRouter()
        Try
            ' This opens whatever gateway the last updateStatus found, so updateStatus must run
            ' first.
            System.Diagnostics.Process.Start("http://" & _gatewayIPAddress)
        Catch ex As Exception

        End Try
    End Sub

    ' used to return the status of testing a url
    Public Enum testUrlStatus
        Success
        InvalidURL
        Failure
    End Enum

    ' Test a URL.  Connect to it and return status
    Public Function TestUrl(ByVal url As String) As testUrlStatus

        ' if URL does not start with http then add it
        If url.ToLower.StartsWith("http") = False Then
            ' Any input starting with "http" in any case, including https, is left as given.
            url = "http://" & url
        End If

        ' create and configure the HTTP request to be made using the supplied URL
        Dim request As HttpWebRequest
        Try
            request = WebRequest.Create(url)
        Catch ex As Exception
            Return testUrlStatus.InvalidURL
        End Try

        ' get the HTTP response
        Dim response As HttpWebResponse = Nothing
        Try
            ' Error statuses such as 404 throw here and are reported as Failure, as are timeouts
            ' and unreachable hosts.
            response = request.GetResponse()
        Catch ex As Exception

        End Try

        ' return failure if response is nothing
        If response Is Nothing Then
            Return testUrlStatus.Failure
        Else
            ' with the response get the status code (200 is ok)
            Dim statusCode As HttpStatusCode = response.StatusCode

            ' close the response
            response.Close()

            If statusCode = HttpStatusCode.OK Then
                Return testUrlStatus.Success
            End If
        End If

        ' any other status, such as 204, is a failure
        Return testUrlStatus.Failure
    End Function

    ' Renews DHCP lease
    Public Sub DHCPRenew()
        Try
            Dim objWMIService As Object = GetObject("winmgmts:Win32_NetworkAdapterConfiguration")
            ' Release comes before renew, so every DHCP adapter drops its address and is briefly
            ' offline. Errors are swallowed.
            objWMIService.ReleaseDHCPLeaseAll()
            objWMIService.RenewDHCPLeaseAll()
        Catch ex As Exception

        End Try
    End Sub

    ' launches help on the firewall topic
    Public Sub HelpOnFirewall()

        Dim helpexe As String = Environment.ExpandEnvironmentVariables("%systemroot%\PCHealth\HelpCtr\Binaries\HelpCtr.exe")

        ' Help and Support Center is used when its executable exists, otherwise the HxHelpPane
        ' viewer.
        If System.IO.File.Exists(helpexe) Then
            Try
                Dim param As String = helpexe & " /url ""hcp://services/subsite?node=TopLevelBucket_2/Networking_and_the_Web/Networking/Internet_Connections/Internet_Connection_Firewall"""
                Shell(param, AppWinStyle.MinimizedFocus)
            Catch ex As Exception

            End Try
        Else
            Try
                Dim hp As New HelpPane.HxHelpPane
                hp.DisplayTask("mshelp://Windows/?id=2140d623-08b5-4356-bb9a-4438a04296ce")
            Catch ex As Exception

            End Try
        End If


    End Sub

    ' launch windows built in network diagnostics
    Public Sub WindowsDiag()
        Try
            ' Shell throws when the file does not exist, and that is what moves on to the ndfapi
            ' diagnostics below.
            Shell(Environment.ExpandEnvironmentVariables("%systemroot%\Network Diagnostic\xpnetdiag.exe"), AppWinStyle.NormalFocus)
        Catch ex As Exception
            Try
                Shell(Environment.ExpandEnvironmentVariables("%systemroot%\system32\rundll32.exe ndfapi,NdfRunDllDiagnoseIncident"), AppWinStyle.NormalFocus)
            Catch ex2 As Exception

            End Try
        End Try
    End Sub
End Class
