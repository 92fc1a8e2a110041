' A short example of Tool4Form as another program uses it: Text2Form gives a form its title,
' captions, column headers, menu items and tooltips from Example.<language letter>.tab beside the
' program; GetMsg fills a message's &1, &2.
Public Class Form7
	Inherits Form
	Public ReadOnly Tip As New ToolTip
	Public ReadOnly Ok As New Button With {.Name = "Ok", .Text = "OK"}
	Public ReadOnly Grid As New DataGridView With {.Name = "Grid"}
	Public ReadOnly List As New ListView With {.Name = "List", .View = View.Details}
	' Tag TEXT=OFF: the panel's children keep their texts.
	Public ReadOnly Box As New Panel With {.Name = "Box", .Tag = "TEXT=OFF"}
	Public ReadOnly Inner As New Label With {.Name = "Inner", .Text = "Inner"}

	Public Sub New()
		Name = "Form7"
		Grid.Columns.Add("Article", "Article")
		Grid.Columns.Add("Count", "Count")
		List.Columns.Add(New ColumnHeader With {.Name = "Code", .Text = "Code"})
		List.Columns.Add("Name")
		Menu = New MainMenu({New MenuItem("&File", {New MenuItem("&Quit")})})
		Box.Controls.Add(Inner)
		Controls.AddRange({Ok, Grid, List, Box})
	End Sub
End Class

Module Example
	Sub Main()
		Console.OutputEncoding = New Text.UTF8Encoding(False)
		Dim t4f As New Tool4Form.Tool4Form(Application.StartupPath, Application.ProductName)
		Dim f As New Form7
		t4f.Text2Form(f, f.Tip)
		Console.WriteLine("Form: " & f.Text)
		Console.WriteLine("Button: " & f.Ok.Text & " / " & f.Tip.GetToolTip(f.Ok))
		For Each c As DataGridViewColumn In f.Grid.Columns
			Console.WriteLine("Grid column: " & c.HeaderText & " / " & c.ToolTipText)
		Next
		For Each c As ColumnHeader In f.List.Columns
			Console.WriteLine("List column: " & c.Text)
		Next
		Console.WriteLine("Menu: " & f.Menu.MenuItems(0).Text & " > " & f.Menu.MenuItems(0).MenuItems(0).Text)
		Console.WriteLine("In the TEXT=OFF panel: " & f.Inner.Text)
		Console.WriteLine(t4f.GetMsg("msg1", "3", "Liste"))
	End Sub
End Module
