Imports System.IO
Imports System.Reflection
Imports BAGMED2TAB
Imports Xunit

' F1 and Tool4Form's rules, with the browser stand-in stubs/bin/chrome.exe on PATH.
Public Class HelpTests
	''' <summary>
	''' Deleted before the F1 test so lines from an earlier run cannot satisfy the wait.
	''' </summary>
	Private Const Log As String = "/tmp/chrome.exe.log"

	' Waits for the browser stand-in to log that line.
	Private Shared Sub AssertBrowserGot(ByVal line As String)
		For i As Integer = 1 To 50
			If File.Exists(Log) AndAlso File.ReadAllLines(Log).Contains(line) Then Return
			Threading.Thread.Sleep(100)
		Next
		' After the wait, this fails and shows the logged lines, or an empty set if the log never
		' appeared.
		Assert.Contains(line, If(File.Exists(Log), File.ReadAllLines(Log), {}))
	End Sub

	<Fact>
	Public Sub F1OpensTheManualAtTheFormsChapterOrAnEntrysPage()
		File.Delete(Log)
		Dim f As Form1 = Global.BAGMED2TAB.My.MyProject.Forms.Form1
		f.t4f = New Tool4Form.Tool4Form(Dir, "BAGMED2TAB")
		Assert.Equal("chrome", f.t4f.exe4pdf)
		' Form1_KeyDown is private, so it is invoked by reflection with an F1 key event; the
		' form's chapter opens by named destination.
		GetType(Form1).GetMethod("Form1_KeyDown", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {f, New KeyEventArgs(Keys.F1)})
		AssertBrowserGot("file:///" & f.t4f.pdf & "#nameddest=2 Bedienung")
		' With a control name, F1 opens that entry's page number instead.
		f.t4f.F1(f, "Button1")
		AssertBrowserGot("file:///" & f.t4f.pdf & "#page=3")
	End Sub

	<Fact>
	Public Sub GetMsgFillsOnlyWholePlaceholdersAndAppendsTheRest()
		' "m" holds &1, &12 and &2; a third value has no placeholder, so it is appended on a new
		' line as "&3=c".
		File.WriteAllText(Path.Combine(Dir, "Msgs." & Tools.Various.GetUserLanguage() & ".tab"), "m" & ControlChars.Tab & "&1 und &12, &2" & vbLf)
		Dim t4f As New Tool4Form.Tool4Form(Dir, "Msgs")
		Assert.Equal("a und &12, b" & vbCrLf & "&3=c", t4f.GetMsg("m", "a", "b", "c"))
		' An empty value leaves &1 standing, and &12 is never touched.
		Assert.Equal("&1 und &12, b", t4f.GetMsg("m", "", "b"))
		' A value that holds its own placeholder goes in once.
		Dim msg As Task(Of String) = Task.Run(Function() t4f.GetMsg("m", "Liste&1.xlsx", "b"))
		' Runs on a task with a five-second limit, so a replacement that keeps finding its own &1
		' fails instead of hanging.
		Assert.True(msg.Wait(5000))
		Assert.Equal("Liste&1.xlsx und &12, b", msg.Result)
	End Sub

	<Theory>
	<InlineData("Print^Prints the list^§3.1", "Prints the list", "§3.1")>
	<InlineData("Print^5", "", "5")>
	<InlineData("Print^Tip^more^!Note", "Tip", "!Note")>
	<InlineData("Print^^§3", "", "0")>
	Public Sub SplitValueTakesTextTooltipAndHelp(ByVal value As String, ByVal tip As String, ByVal help As String)
		Dim text As String = "", t As String = "", h As String = ""
		Tool4Form.Tool4Form.SplitValue("id", value, text, t, h)
		Assert.Equal({"Print", tip, help}, {text, t, h})
	End Sub

	' Through the library's example: its form and its .tab.
	<Fact>
	Public Sub Text2FormSetsHeadersMenusAndTooltipsButNotBehindTextOff()
		Dim f As New Global.Example.Form7
		' An old DataGrid beside them is left as it is.
		f.Controls.Add(New DataGrid With {.Name = "Old"})
		Dim t4f As New Tool4Form.Tool4Form(Dir, "Example")
		t4f.Text2Form(f, f.Tip)
		Assert.Equal("Beispiel", f.Text)
		Assert.Equal({"Übernehmen", "Speichert die Eingaben"}, {f.Ok.Text, f.Tip.GetToolTip(f.Ok)})
		Assert.Equal({"Artikel", "Name des Artikels", "Menge", "Anzahl Stück"},
			{f.Grid.Columns(0).HeaderText, f.Grid.Columns(0).ToolTipText, f.Grid.Columns(1).HeaderText, f.Grid.Columns(1).ToolTipText})
		Assert.Equal({"Nummer", "Bezeichnung"}, {f.List.Columns(0).Text, f.List.Columns(1).Text})
		Assert.Equal({"&Datei", "&Beenden"}, {f.Menu.MenuItems(0).Text, f.Menu.MenuItems(0).MenuItems(0).Text})
		' Inner lies in the TEXT=OFF panel, so it keeps "Inner".
		Assert.Equal("Inner", f.Inner.Text)
	End Sub
End Class
