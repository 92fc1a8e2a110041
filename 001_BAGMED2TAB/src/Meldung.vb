''' <summary>
''' Writes numbered messages to Form1.Info1, taking the text for "msg"+nr from t4f with a fallback
''' and appending " =&gt; " detail if given. Fehler2Benutzer then aborts through ABEND or shows a
''' box; Info2String only returns the text.
''' </summary>
Public Module Meldung

	Public Sub Fehler2Benutzer(nr As Integer, abbruch As Boolean,
						Optional ergänzend As String = "")
		Dim s1 As String = "Fehler=" & nr
		s1 = Form1.t4f.GetText("msg" & nr, s1)
		If ergänzend.Length > 0 Then s1 &= " => " & ergänzend
		Form1.Info1.Text &= s1 & vbNewLine
		Form1.Info1.Update()
		If abbruch Then
			Form1.ABEND(s1, "")
		Else
			MsgBox(s1, MsgBoxStyle.OkOnly, nr)
		End If
	End Sub
	Public Sub Info2Benutzer(nr As Integer, meldung As String,
						Optional ergänzend As String = "")
		Dim s1 As String = Form1.t4f.GetText("msg" & nr, meldung)
		If ergänzend.Length > 0 Then s1 &= " => " & ergänzend
		Form1.Info1.Text &= s1 & vbNewLine
		Form1.Info1.Update()
	End Sub
	Public Function Info2String(nr As Integer, meldung As String) As String
		Return Form1.t4f.GetText("msg" & nr, meldung)
	End Function
End Module
