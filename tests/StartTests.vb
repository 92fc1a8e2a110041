Imports System.IO
Imports BAGMED2TAB
Imports Xunit

' The test output folder: the shipped .tab, .par and .pdf, the test list and the example's .tab.
Friend Module TestFolder
	Friend ReadOnly Dir As String = AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c, "\"c)
End Module

' Start and the rules under it: the .tab's texts on Form1, BTree1's lookup, Tool4Param.
Public Class StartTests

	<Fact>
	Public Sub StartPutsTheTabTextsOnForm1()
		' As in Form1_Load: the licence check runs first and refuses.
		CheckLicense()
		Assert.Equal("", SOFTWAREVERSION)
		Dim f As Form1 = Global.BAGMED2TAB.My.MyProject.Forms.Form1
		f.t4f = New Tool4Form.Tool4Form(Dir, "BAGMED2TAB")
		f.t4f.Text2Form(f, f.ToolTip1)
		Assert.Equal("BAGMED2TAB - Arzneimittelliste des BAG einlesen", f.Text)
		Assert.Equal("Start", f.Button1.Text)
		Assert.Equal("Liste einlesen und in T_MedicamentList schreiben", f.ToolTip1.GetToolTip(f.Button1))
		Assert.Equal("Handbuch öffnen", f.ToolTip1.GetToolTip(f.PDF))
		Assert.Equal("Start Deutsch", f.t4f.GetText("de"))
	End Sub

	<Fact>
	Public Sub GetTextFindsKeysInAnyCaseAmongManyAndTheLastOfARepeatedKey()
		Dim lines As New List(Of String)
		For i As Integer = 60 To 1 Step -7
			lines.Add("Key" & i & ControlChars.Tab & "text " & i)
			lines.Add("key" & (61 - i) & ControlChars.Tab & "text " & (61 - i))
		Next
		lines.Add("KEY57" & ControlChars.Tab & "again")
		File.WriteAllLines(Path.Combine(Dir, "Keys." & Tools.Various.GetUserLanguage() & ".tab"), lines)
		Dim t4f As New Tool4Form.Tool4Form(Dir, "Keys")
		For i As Integer = 60 To 1 Step -7
			Assert.Equal("text " & i, t4f.GetText("KEY" & i))
		Next
		Assert.Equal("text 8", t4f.GetText("kEy8"))
		Assert.Equal("again", t4f.GetText("Key57"))
		Assert.Equal("none", t4f.GetText("key5", "none"))
	End Sub

	<Fact>
	Public Sub GetParamGivesTheDefaultForANameTheFileLacks()
		File.WriteAllText(Path.Combine(Dir, "Params.par"), "sheet" & ControlChars.Tab & "a,b,c" & vbLf & "index" & vbLf)
		Dim t4p As New Tool4Param.Tool4Param(Dir, "Params")
		Assert.Equal("a,b,c", t4p.GetParam("sheet", ""))
		Assert.Equal("dflt", t4p.GetParam("index", "dflt"))
		Assert.Equal("dflt", t4p.GetParam("oledb", "dflt"))
	End Sub
End Class
