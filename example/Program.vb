' Example host of the NetworkCheck control: shows it in a window, runs the scan and writes what
' it found, then tests each URL given on the command line and closes the window.
Module Program
    ''' <summary>
    ''' WPF needs a single-threaded apartment, so without this attribute creating the Window throws.
    ''' </summary>
    <STAThread()>
    Sub Main(ByVal args As String())
        Dim check As New NetworkCheck()
        Dim window As New Window With {.Title = "Network check", .Content = check}

        ' ContentRendered fires after the window first draws its content, so the scan runs with
        ' the control already on screen; the handler runs on the UI thread, so the window stops
        ' responding until the scan and every URL test finish.
        AddHandler window.ContentRendered,
            Sub()
                check.runScan()
                Console.WriteLine("ComputerName: " & check.ComputerName)
                Console.WriteLine("IPAddress: " & check.IPAddress)
                Console.WriteLine("GatewayIPAddress: " & check.GatewayIPAddress)
                Console.WriteLine("NetworkType: " & check.NetworkType.ToString())
                Console.WriteLine("Adapter: " & check.Adapter)
                Console.WriteLine("MacAddress: " & check.MacAddress)
                Console.WriteLine("RouterMacAddress: " & check.RouterMacAddress)
                Console.WriteLine("RouterSSID: " & check.RouterSSID)
                Console.WriteLine("SignalStrength: " & check.SignalStrength)
                Console.WriteLine("Security: " & check.Security)
                Console.WriteLine("WanIP: " & check.WanIP)
                Console.WriteLine("TopImageName: " & check.TopImageName)
                Console.WriteLine("BottomImageName: " & check.BottomImageName)

                For Each network As NetworkCheck.WirelessAccessPoint In check.WirelessNetworks
                    Console.WriteLine("Wireless network: " & network.SSID & ", " & network.SignalQuality & ", " &
                                      network.Authentication & ", " & network.Type.ToString() & ", connected: " & network.IsConnected)
                Next

                ' With no command-line arguments, no URL is tested.
                For Each url As String In args
                    Console.WriteLine("TestUrl " & url & ": " & check.TestUrl(url).ToString())
                Next

                ' Closing the only window makes app.Run return, which ends Main.
                window.Close()
            End Sub

        Dim app As New Application()
        ' Run shows the window and blocks until it closes.
        app.Run(window)
    End Sub
End Module
