' Runs the license check at load and stores its result in SOFTWAREVERSION.
Imports LicenseCheck
Module Version
	Public PROGNAME As String = Application.ProductName
	Public SOFTWAREVERSION As String
	Public Sub CheckLicense()
		Dim l As New LicenseCheck.LicenseCheck
		SOFTWAREVERSION = l.CheckServer(1, "", "")
	End Sub
End Module
