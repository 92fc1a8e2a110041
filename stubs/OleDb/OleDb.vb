' Stand-in for System.Data.OleDb and the Excel OLE DB provider, which Mono cannot run: only the
' members that Form1 calls. It reads the .xlsx named by "data source=" through ExcelDataReader;
' each sheet is a table "name$" whose first row is the header (HDR=YES).
Imports System.IO
Imports System.Text.RegularExpressions
Imports ExcelDataReader

Namespace Global.System.Data.OleDb

	Public Class OleDbSchemaGuid
		Public Shared ReadOnly Tables As New Guid("c8b52229-5cf3-11ce-ade5-00aa0044773d")
	End Class

	Public Class OleDbConnection
		Implements IDisposable
		Private ReadOnly file As String
		' The rows of each sheet, header row included.
		Friend Sheets As Dictionary(Of String, List(Of Object()))

		Public Sub New(ByVal connectionString As String)
			file = Regex.Match(connectionString, "data source=([^;]*)", RegexOptions.IgnoreCase).Groups(1).Value
		End Sub

		Public Sub Open()
			Sheets = New Dictionary(Of String, List(Of Object()))(StringComparer.OrdinalIgnoreCase)
			Using s As Stream = System.IO.File.OpenRead(file), r As IExcelDataReader = ExcelReaderFactory.CreateReader(s)
				Do
					Dim rows As New List(Of Object())
					Do While r.Read()
						Dim row(r.FieldCount - 1) As Object
						For i As Integer = 0 To row.Length - 1
							' An empty cell gives DBNull.Value, as OleDb does.
							row(i) = If(r.GetValue(i), DBNull.Value)
						Next
						rows.Add(row)
					Loop
					Sheets(r.Name) = rows
				Loop While r.NextResult()
			End Using
		End Sub

		Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
			Dim t As New DataTable
			t.Columns.Add("TABLE_NAME")
			For Each name As String In Sheets.Keys
				t.Rows.Add(name & "$")
			Next
			Return t
		End Function

		Public Function CreateCommand() As OleDbCommand
			Return New OleDbCommand With {.Connection = Me}
		End Function

		Public Sub Close()
			Sheets = Nothing
		End Sub

		Public Sub Dispose() Implements IDisposable.Dispose
			Close()
		End Sub
	End Class

	Public Class OleDbCommand
		Friend Connection As OleDbConnection
		Public Property CommandText As String

		''' <summary>
		''' Takes "SELECT * FROM [name$]" and gives that sheet's rows after the header row.
		''' </summary>
		Public Function ExecuteReader() As OleDbDataReader
			Dim name As String = Regex.Match(CommandText, "FROM \[(.*)\$\]", RegexOptions.IgnoreCase).Groups(1).Value
			If Not Connection.Sheets.ContainsKey(name) Then Throw New InvalidOperationException("No sheet '" & name & "' in the workbook.")
			Return New OleDbDataReader(Connection.Sheets(name).Skip(1).GetEnumerator())
		End Function
	End Class

	Public Class OleDbDataReader
		Private ReadOnly rows As IEnumerator(Of Object())

		Friend Sub New(ByVal rows As IEnumerator(Of Object()))
			Me.rows = rows
		End Sub

		Public Function Read() As Boolean
			Return rows.MoveNext()
		End Function

		Public Function GetValue(ByVal i As Integer) As Object
			Return rows.Current(i)
		End Function
	End Class

End Namespace
