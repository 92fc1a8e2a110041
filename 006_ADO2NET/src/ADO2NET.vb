Imports System.Data.Odbc

''' <summary>
''' One SQL statement at a time through ODBC: Open runs it, Read and GetValueI walk the rows a
''' SELECT gives, Close ends both.
''' </summary>
Public Class ADO2NET
	Private con As OdbcConnection
	Private reader As OdbcDataReader

	Public Sub Open(ByVal connection As String, ByVal sql As String)
		con = New OdbcConnection(connection)
		con.Open()
		reader = New OdbcCommand(sql, con).ExecuteReader()
	End Sub

	Public Function Read() As Boolean
		Return reader.Read()
	End Function

	Public Function GetValueI(ByVal i As Integer) As Integer
		Return CInt(reader.GetValue(i))
	End Function

	''' <summary>
	''' Also safe after a failed Open.
	''' </summary>
	Public Sub Close()
		If reader IsNot Nothing Then reader.Close()
		If con IsNot Nothing Then con.Close()
		reader = Nothing
		con = Nothing
	End Sub
End Class
