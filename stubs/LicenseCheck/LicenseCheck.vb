' Stand-in for the licence client and its licence server, which cannot be had here.
' CheckServer always refuses: it returns an empty version. No key, setting or date passes it.
Public Class LicenseCheck
	Public Function CheckServer(ByVal product As Integer, ByVal user As String, ByVal key As String) As String
		Return ""
	End Function
End Class
