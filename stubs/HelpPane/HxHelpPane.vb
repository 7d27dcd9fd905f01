' Stand-in for the Help Pane COM interop assembly: the IHxHelpPaneServer interface of the
' Windows Help Pane server, with only DisplayTask. New HxHelpPane creates the real server
' where COM has it.
<ComImport(), Guid("8cec592c-07a1-11d9-b15e-000d56bfe6ee"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown), CoClass(GetType(HxHelpPaneServer))>
Public Interface HxHelpPane
    Sub DisplayTask(<MarshalAs(UnmanagedType.LPWStr)> ByVal url As String)
End Interface

<ComImport(), Guid("8cec58ae-07a1-11d9-b15e-000d56bfe6ee")>
Public Class HxHelpPaneServer
End Class
