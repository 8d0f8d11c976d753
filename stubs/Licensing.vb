' Stand-in for the ZoneDial licensing library. No licence server or key can be had here, so the
' check always refuses.
Namespace Licensing_DLL
    Public Class ZoneDial_Licensing
        Public Function checkLicense(ByVal bShowDialog As Boolean, ByVal iProductCode As Integer, _
                                     ByRef sErrorMessage As String, ByRef sMessage As String, _
                                     ByRef eStatus As Boolean, ByRef sLicenseType As String, _
                                     ByRef bLicensePresent As Boolean) As Boolean
            sErrorMessage = "No ZoneDial licence is installed on this computer."
            eStatus = False
            bLicensePresent = False
            Return False
        End Function
    End Class
End Namespace
