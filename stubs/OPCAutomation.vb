' Stand-in for the OPC Automation library's OPCServer type. The status window declares a
' server variable and never calls it, so the type is empty.
Namespace OPCAutomation
    Public Class OPCServer
    End Class
End Namespace
