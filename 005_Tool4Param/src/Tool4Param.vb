Imports System.IO

''' <summary>
''' Reads the parameters from "StartupPath\ProductName.par": one "name&lt;Tab&gt;value" per line.
''' </summary>
Public Class Tool4Param
	''' <summary>
	''' Names match in any case, and a name repeated in the file keeps its last value because the
	''' indexer overwrites.
	''' </summary>
	Private ReadOnly par As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

	Public Sub New(ByVal StartupPath As String, ByVal ProductName As String)
		For Each line As String In File.ReadAllLines(StartupPath & "\" & ProductName & ".par")
			Dim p As Integer = line.IndexOf(ControlChars.Tab)
			' p > 0 skips lines without a tab or starting with one; "index" alone on a line is
			' therefore absent.
			If p > 0 Then par(line.Substring(0, p).Trim) = line.Substring(p + 1).Trim
		Next
	End Sub

	Public Function GetParam(ByVal name As String, ByVal notfound As String) As String
		Dim value As String = Nothing
		If par.TryGetValue(name, value) Then Return value
		Return notfound
	End Function
End Class
