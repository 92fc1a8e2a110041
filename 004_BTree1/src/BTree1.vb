''' <summary>
''' An entry of a Table. Compare returns less than 0, 0 or more than 0 as Me sorts before, equal
''' to or after d.
''' </summary>
Public MustInherit Class Data
	Public MustOverride Function Compare(ByRef d As Data) As Short
End Class

''' <summary>
''' Entries kept in the order of their Compare, one per key.
''' </summary>
Public Class Table
	Private ReadOnly items As New List(Of Data)

	''' <summary>
	''' Index of the entry equal to d, else the complement of the index where d belongs.
	''' </summary>
	Private Function Search(ByVal d As Data) As Integer
		Dim lo As Integer = 0
		Dim hi As Integer = items.Count - 1
		Do While lo <= hi
			Dim m As Integer = (lo + hi) \ 2
			Dim c As Short = items(m).Compare(d)
			If c = 0 Then Return m
			If c < 0 Then lo = m + 1 Else hi = m - 1
		Loop
		Return Not lo
	End Function

	''' <summary>
	''' An entry with an equal key replaces the earlier one.
	''' </summary>
	Public Sub Add(ByVal d As Data)
		Dim i As Integer = Search(d)
		If i >= 0 Then items(i) = d Else items.Insert(Not i, d)
	End Sub

	''' <summary>
	''' With "=" the entry equal to d, or Nothing.
	''' </summary>
	Public Function Find(ByVal d As Data, ByVal op As String) As Data
		Dim i As Integer = Search(d)
		If op = "=" AndAlso i >= 0 Then Return items(i)
		Return Nothing
	End Function
End Class
