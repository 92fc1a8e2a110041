' Imports an Excel medicament list into the SQL table T_MedicamentList. On load it reads its
' parameters, lets the user pick an .xlsx file, and takes the language from the file-name suffix
' to choose the sheet. Button1 then fetches a starting TID, deletes the rows whose External is
' set, and reads each sheet row. Each row's text is inserted with its digit-only external number,
' and rejected rows and failed inserts go to errfile. The shared counters are reset per run and
' reported at the end.
Imports System.Data.OleDb
Imports System.IO
Imports System.Text
Imports Tools.Various

Public Class Form1
	''' <summary>
	''' Shared by the delete and every insert; it is opened and closed once per statement.
	''' </summary>
	Public ado As New ADO2NET.ADO2NET
	''' <summary>
	''' Open INSERT prefix; XLS2SQL appends the values and the closing parenthesis.
	''' </summary>
	Public sql1 As String = "INSERT INTO T_MedicamentList ([TID], [Medicament], [External]) VALUES("
	Public tid As Long = 0
	Public t4f As Tool4Form.Tool4Form
	Public mpbn As Integer '=progressbar.value
	Public mpbl As Integer '=progressbar.maximum
	Public oledb As String = ""
	Public xlsfile As String = ""
	Public xlsread As Integer = 0
	Public xlserr As Integer = 0
	Public sqlerr As Integer = 0
	Public sqlwri As Integer = 0
	Public errfile As String = "c:\temp\bagmed2err.txt"
	Public txtdelimiter As String = "@"
	Public language As Integer = 0 '0=de,1=fr,2=it
	''' <summary>
	''' Sheet names from parameter "sheet", indexed by language (de, fr, it order).
	''' </summary>
	Public sheet() As String = Nothing
	Public sqlconn As String = ""
	Public enc As System.Text.Encoding = System.Text.Encoding.GetEncoding(28605) 'iso-8859-15
	Public swerr As StreamWriter
	''' <summary>
	''' Column positions from parameter "index", passed as strings to GetValue; entries 0–2 are
	''' joined, 3 is the characteristic and 4 is the external number.
	''' </summary>
	Public index() As String = Nothing
	Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
		' ---------------------------------------------------
		CheckLicense()
		MaximizeBox = False
		' ---------------------------------------------------
		t4f = New Tool4Form.Tool4Form(Application.StartupPath, Application.ProductName)
		t4f.Text2Form(Me, ToolTip1)
		ProgressBar1.Visible = False
		' The label's initial text length becomes the wrap width used by Progress.
		mpbl = ProgressBar1.Text.Count

		LoadParameter()
		xlsfile = SelectFile("Select Excel-File ex BAG", xlsfile, "*.xlsx")
		' A cancelled dialog returns "", so the help PDF opens and the form closes.
		If Not IsFile(xlsfile) Then
			t4f.Start4Process(Me, t4f.pdf, "", False)
			Me.Close()
		Else
			Dim s1 As String
			' For example, "List-FR.xlsx" gives "-fr.xlsx", which sets language 1.
			s1 = RSTR(xlsfile, 8).ToLower
			Select Case s1
				Case "-de.xlsx"
					language = 0
					Button1.Text = t4f.GetText("de", s1)
				Case "-fr.xlsx"
					language = 1
					Button1.Text = t4f.GetText("fr", s1)
				Case "-it.xlsx"
					language = 2
					Button1.Text = t4f.GetText("it", s1)
				Case Else
					' Any other suffix aborts, because abbruch True makes Fehler2Benutzer close
					' the form.
					Fehler2Benutzer(1, True, s1)
			End Select
			Info1.Text = xlsfile & vbNewLine
			' The whole string is lowercased and the path is inserted after "source=", so the
			' oledb parameter must contain an empty "source=" entry.
			oledb = oledb.ToLower.Replace("source=", "source=" & xlsfile)
		End If
	End Sub
	''' <summary>
	''' Parameter "oledb" is stored without "Provider="; an empty list parameter splits into one ""
	''' element.
	''' </summary>
	Private Sub LoadParameter()
		Dim s1 As String = ""
		Dim t4p As New Tool4Param.Tool4Param(Application.StartupPath, Application.ProductName)
		oledb = "Provider=" & t4p.GetParam("oledb", "")
		s1 = t4p.GetParam("sheet", "")
		sheet = s1.Split(New [Char]() {","c})
		sqlconn = t4p.GetParam("sqlconn", "")
		s1 = t4p.GetParam("index", "")
		index = s1.Split(New [Char]() {","c})
		t4p = Nothing
	End Sub
	Private Sub PDF_Click(sender As Object, e As EventArgs) Handles PDF.Click
		t4f.Start4Process(Me, t4f.pdf, "", False)
	End Sub
	Public Sub ABEND(msg As String, err As String)
		MsgBox(msg & vbNewLine & err, MsgBoxStyle.Critical + MsgBoxStyle.MsgBoxSetForeground)
		Me.Close()
	End Sub
	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
		Button1.BackColor = System.Drawing.SystemColors.ActiveCaption
		mpbn = 0
		' Each run counts and keeps its error file anew.
		xlsread = 0 : xlserr = 0 : sqlerr = 0 : sqlwri = 0
		ProgressBar1.Visible = True
		Info1.Text &= errfile & vbNewLine
		' Fetched once per run, then advanced per valid row in XLS2SQL.
		tid = GetTID()
		ReadAllXLS(xlsfile, sheet(language))
		swerr.Close()
		Info1.Text &= "xlsread=" & xlsread & vbNewLine
		Info1.Text &= "xlserror=" & xlserr & vbNewLine
		Info1.Text &= "sqlwrite=" & sqlwri & vbNewLine
		Info1.Text &= "sqlerror=" & sqlerr & vbNewLine
		Info2Benutzer(8, "End of processing")
		Button1.BackColor = System.Drawing.SystemColors.Control
		ProgressBar1.Visible = False
		' The error file is kept only if any row or insert failed.
		If xlserr = 0 And sqlerr = 0 Then System.IO.File.Delete(errfile)
	End Sub
	Private Sub Form1_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
		If e.KeyCode = Keys.F1 Then t4f.F1(Me, "", "")
	End Sub
	''' <summary>
	''' Multiselect is off, so the loop yields the single chosen name, or "" on cancel.
	''' </summary>
	Private Function SelectFile(titel As String, datei As String, filter As String) As String
		Dim FileOpenDialog As New OpenFileDialog
		Dim ReturnFile As String = ""
		FileOpenDialog.Title = titel
		FileOpenDialog.FileName = datei
		FileOpenDialog.Filter = datei & "|" & filter
		FileOpenDialog.FilterIndex = 1
		FileOpenDialog.Multiselect = False
		If FileOpenDialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
			Dim sFile() As String = FileOpenDialog.FileNames
			For Each s As String In sFile
				ReturnFile = s
			Next
		End If
		FileOpenDialog.Dispose()
		Return ReturnFile
	End Function
	Private Function GetSchemaTable(connectionString As String) As DataTable
		Dim schemaTable As DataTable
		Using connection As New OleDbConnection(connectionString)
			connection.Open()
			schemaTable = connection.GetOleDbSchemaTable(OleDbSchemaGuid.Tables, New Object() {Nothing, Nothing, Nothing, "TABLE"})
		End Using
		Return schemaTable
	End Function
	Private Sub ReadAllXLS(datei As String, blatt As String)
		Dim dbtab As DataTable = GetSchemaTable(oledb)
		' The error file is rewritten from scratch on every run.
		System.IO.File.Delete(errfile)
		swerr = New StreamWriter(errfile, False, enc)
		Dim src As String
		Dim tgt As String

		Using con As OleDbConnection = New OleDbConnection(oledb)
			Dim cmd As OleDbCommand = con.CreateCommand
			' OLE DB addresses Excel sheets as [name$].
			blatt = "[" & blatt & "$]"
			Try
				cmd.CommandText = "SELECT * FROM " & blatt
				con.Open()
				Dim reader As OleDbDataReader = cmd.ExecuteReader()
				Try
					Info2Benutzer(10, "T_MedicamentList")
					' The delete runs only after the sheet opened successfully, and rows without
					' External survive it.
					ado.Open(sqlconn, "DELETE FROM T_MedicamentList WHERE [External] IS NOT NULL")
					ado.Close()
				Catch ex As Exception
					Fehler2Benutzer(102, True, ex.Message)
					Exit Sub
				End Try

				Do While reader.Read
					Progress(ProgressBar1)
					xlsread += 1
					' For example, "Aspirin", "500 mg", "Tabl" with characteristic "forte" give
					' "Aspirin, 500 mg, Tabl (forte)".
					src = reader.GetValue(index(0)).ToString.Trim & ", " &
						 reader.GetValue(index(1)).ToString.Trim & ", " &
						 reader.GetValue(index(2)).ToString.Trim &
						 Charakteristikum(reader.GetValue(index(3)).ToString.Trim)
					tgt = reader.GetValue(index(4)).ToString.Trim
					If Swissmedic(tgt) Then
						' write in sql
						XLS2SQL(src, tgt)
					Else
						' Rejected rows are logged as "text #external".
						swerr.WriteLine(src & " #" & tgt)
						xlserr += 1
					End If
				Loop
			Catch ex As Exception
				Fehler2Benutzer(2, True, ex.Message)
			End Try
			con.Close()
		End Using
	End Sub
	Private Function Swissmedic(e As String) As Boolean
		If e.Length < 1 Then Return False
		' IsNumeric alone accepts "1.5" or "-3", so the loop also rejects any non-digit; "12345"
		' passes and "12 345" fails.
		If Not IsNumeric(e) Then Return False
		For Each c As Char In e
			If c < "0"c OrElse c > "9"c Then Return False
		Next
		Return True
	End Function
	Private Function Charakteristikum(s As String) As String
		' An empty characteristic adds nothing, avoiding " ()".
		If s.Length = 0 Then
			Return s
		Else
			Return " (" & s & ")"
		End If
	End Function
	'External--------------------------------------------------------------------------------------------------------------
	Private Sub XLS2SQL(medicament As String, external As String)
		Dim sql2 As String = ""
		' For example, tid 1000, "A, B" and "12345" give "1000,'A, B',12345)"; external stays
		' unquoted as a number.
		sql2 = tid & ",'" & Quote39(medicament) & "'," & external & ")"
		Try
			ado.Open(sqlconn, sql1 & sql2)
			sqlwri += 1
		Catch ex As Exception
			swerr.WriteLine(sql1 & sql2 & " ex.Message=" & ex.Message)
			sqlerr += 1
		Finally
			ado.Close()
		End Try
		' Advances even after a failed insert, so failures leave gaps in TID.
		tid += 1
	End Sub
	''' <summary>
	''' Uses its own connection and reads the first column of the single row returned by
	''' dbo.uf_NEWID().
	''' </summary>
	Private Function GetTID() As Long
		Dim ado3 As New ADO2NET.ADO2NET
		ado3.Open(sqlconn, "SELECT dbo.uf_NEWID()")
		ado3.Read()
		Dim t As Long = ado3.GetValueI(0)
		ado3.Close()
		Return t
	End Function
	Private Sub Progress(ByRef pl As Label)
		Dim tl As Integer = pl.Text.Length
		Try
			mpbn += 1
			' With mpbl 20, row 1 finds the full initial text and clears it, rows 2–19 add
			' squares, and row 20 clears again, so 1 to mpbl squares show.
			If mpbn Mod mpbl = 0 Then
				pl.Text = ""
			Else
				If tl >= mpbl Then
					pl.Text = ""
				End If
			End If
			pl.Text &= "□"
		Catch ex As Exception
		End Try
		' Forces a repaint, since the import loop blocks normal painting.
		pl.Refresh()
	End Sub
End Class
