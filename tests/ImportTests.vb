Imports System.Data.Odbc
Imports System.IO
Imports System.Reflection
Imports BAGMED2TAB
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Choosing the list and Start against the SQL Server stand-in (stubs/sqlserver/start.sh) and the
' shipped test list.
Public Class ImportTests
	Private Shared ReadOnly List As String = Path.Combine(Dir, "data", "Medikamentenliste-de.xlsx")
	Private Shared ReadOnly Conn As String = New Tool4Param.Tool4Param(Dir, "BAGMED2TAB").GetParam("sqlconn", "")

	Private Shared Function Sql(ByVal text As String) As List(Of String)
		Dim rows As New List(Of String)
		Using con As New OdbcConnection(Conn)
			con.Open()
			Using r As OdbcDataReader = New OdbcCommand(text, con).ExecuteReader()
				Do While r.Read
					rows.Add(String.Join("|", Enumerable.Range(0, r.FieldCount).Select(Function(i) r(i).ToString)))
				Loop
			End Using
		End Using
		Return rows
	End Function

	' Two rows of one's own: the one without External stays, the other goes.
	Private Shared Sub SeedTable()
		Sql("DELETE FROM T_MedicamentList")
		Sql("INSERT INTO T_MedicamentList VALUES (1, 'Eigenes Präparat', NULL), (2, 'Alt', 99999)")
		Directory.CreateDirectory("c:/temp")
	End Sub

	<Fact>
	Public Sub StartRewritesTheListRowsAndLogsTheRejected()
		SeedTable()
		Dim f As Form1 = Global.BAGMED2TAB.My.MyProject.Forms.Form1
		' What Form1_Load sets, from the shipped .tab and .par: under the test host
		' Application.StartupPath is the host's folder, not the program's.
		f.t4f = New Tool4Form.Tool4Form(Dir, "BAGMED2TAB")
		Dim t4p As New Tool4Param.Tool4Param(Dir, "BAGMED2TAB")
		f.oledb = ("Provider=" & t4p.GetParam("oledb", "")).ToLower.Replace("source=", "source=" & List)
		f.sheet = t4p.GetParam("sheet", "").Split(","c)
		f.index = t4p.GetParam("index", "").Split(","c)
		f.sqlconn = Conn
		f.xlsfile = List
		GetType(Form1).GetMethod("Button1_Click", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f.Button1, EventArgs.Empty})

		' TIDs follow uf_NEWID; the over-long row's failed insert still used TID 6.
		Assert.Equal({"1|Eigenes Präparat|",
			"3|Aspirin, 500 mg, Tabletten (Brausetabletten)|12345",
			"4|Bepanthen, 5 %, Salbe|23456",
			"5|Cicaprotect l'original, 40 ml, Emulsion (Sonnenschutz)|34567",
			"7|Zyrtec, 10 mg, Filmtabletten|67890"},
			Sql("SELECT TID, Medicament, External FROM T_MedicamentList ORDER BY TID"))
		Dim err As String() = File.ReadAllLines(f.errfile, f.enc)
		Assert.Equal("Dafalgan, 1 g, Filmtabletten #4567x", err(0))
		Assert.StartsWith(f.sql1 & "6,'Langer Name", err(1))
		Assert.Contains(" ex.Message=", err(1))
		For Each s As String In {"T_MedicamentList wird neu geschrieben", "xlsread=6", "xlserror=1", "sqlwrite=4", "sqlerror=1", "Verarbeitung beendet"}
			Assert.Contains(s & vbNewLine, f.Info1.Text)
		Next
	End Sub

	<Theory>
	<InlineData("12345", True)>
	<InlineData("", False)>
	<InlineData("-1", False)>
	<InlineData("1.5", False)>
	<InlineData("1234x", False)>
	Public Sub SwissmedicTakesOnlyDigits(ByVal nr As String, ByVal valid As Boolean)
		Dim swissmedic As MethodInfo = GetType(Form1).GetMethod("Swissmedic", BindingFlags.NonPublic Or BindingFlags.Instance)
		Assert.Equal(valid, swissmedic.Invoke(Global.BAGMED2TAB.My.MyProject.Forms.Form1, {nr}))
	End Sub

	Private Shared Sub XdoTool(ByVal args As String)
		Using p As Process = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False})
			If Not p.WaitForExit(60000) Then p.Kill()
		End Using
	End Sub

	' The program itself under this display: the file dialog is answered with an upper-case
	' "-FR.XLSX" list, then Start is clicked; the French sheet lands in the table.
	<Fact>
	Public Sub TheEndingOfTheFileNamePicksTheSheet()
		SeedTable()
		Dim fr As String = Path.Combine(Path.GetTempPath(), "LISTE-FR.XLSX")
		File.Copy(List, fr, True)
		Using p As Process = Process.Start(New ProcessStartInfo("mono", Path.Combine(Dir, "BAGMED2TAB.exe")) With {.UseShellExecute = False})
			Try
				XdoTool("search --sync --onlyvisible --name ""Select Excel-File""")
				XdoTool("type """ & fr & """")
				XdoTool("key Return")
				XdoTool("search --sync --onlyvisible --name ""BAGMED2TAB - "" mousemove --window %1 60 34 click 1")
				Dim rows As New List(Of String)
				For i As Integer = 1 To 100
					rows = Sql("SELECT Medicament, External FROM T_MedicamentList WHERE TID > 2 ORDER BY TID")
					If rows.Count = 2 Then Exit For
					Threading.Thread.Sleep(200)
				Next
				Assert.Equal({"Aspirine, 500 mg, comprimés (effervescents)|12345", "Bépanthène, 5 %, pommade|23456"}, rows)
			Finally
				p.Kill()
			End Try
		End Using
	End Sub
End Class
