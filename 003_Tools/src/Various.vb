Imports System.Globalization
Imports System.IO

Public Module Various

	''' <summary>
	''' True when the path names an existing file; "" gives False.
	''' </summary>
	Public Function IsFile(ByVal path As String) As Boolean
		Return File.Exists(path)
	End Function

	Public Function LSTR(ByVal s As String, ByVal n As Integer) As String
		Return Strings.Left(s, n)
	End Function

	Public Function RSTR(ByVal s As String, ByVal n As Integer) As String
		Return Strings.Right(s, n)
	End Function

	''' <summary>
	''' First letter of the user's UI language in upper case: D, F, I, E.
	''' </summary>
	Public Function GetUserLanguage() As Char
		Return Char.ToUpper(CultureInfo.CurrentUICulture.TwoLetterISOLanguageName(0))
	End Function

	''' <summary>
	''' The user's own copy of the file in the user's application-data folder when there is one,
	''' else the path given.
	''' </summary>
	Public Function GetUserFile(ByVal path As String) As String
		Dim name As String = path.Substring(path.LastIndexOfAny({"\"c, "/"c}) + 1)
		Dim own As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), name)
		If IsFile(own) Then Return own
		Return path
	End Function

	''' <summary>
	''' Doubles each ' so the text fits in an SQL string literal.
	''' </summary>
	Public Function Quote39(ByVal s As String) As String
		Return s.Replace("'", "''")
	End Function

End Module
