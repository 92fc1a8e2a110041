' Loads a per-language .tab table of tab-separated ID and text pairs into a B-tree, then uses it
' to fill the captions, column headers, menu texts and tooltips of Windows forms, and to build
' formatted messages. Keys join the trailing number of a form's name with a dot to a control name,
' a column name or index, or a menu text, so form Print10 looks up "10.btnOK". Stored values use
' Chr(1) for line breaks and "^" to separate text, tooltip and help target. When the PDF path
' derived from the table's path exists, the constructor probes for a browser and reads the "§"
' entry into a second tree of chapter pages, which F1 uses to open the PDF at a page or named
' destination. Both trees are filled only in the constructor, so all lookups depend on it having
' finished.
Imports System.IO
Imports Tools.Various

Public Class Tool4Form

    ''' <summary>
    ''' Translation entries read from the .tab file, searched by GetText and, through it, by every
    ''' form and help method.
    ''' </summary>
    Private bt1 As New BTree1.Table
    ''' <summary>
    ''' Chapter entries parsed from the "§" entry by PDF4Help and searched by GetPage and
    ''' GetChapter.
    ''' </summary>
    Private bt2 As New BTree1.Table
    ''' <summary>
    ''' Encoding File2BTree1 uses to read the .tab file.
    ''' </summary>
    Public Shared ReadOnly enc As System.Text.Encoding = System.Text.Encoding.UTF8

    ''' <summary>
    ''' One .tab entry: ID is the key and Text the raw value, still holding Chr(1) where a line
    ''' break belongs. Compare upper-cases both IDs, so "10.BtnOK" and "10.btnok" count as equal in
    ''' the tree.
    ''' </summary>
    Private Class cText1
        Inherits BTree1.Data
        Public ID As String
        Public Text As String
        Public Overrides Function Compare(ByRef d As BTree1.Data) As Short
            Compare = String.Compare(UCase(Me.ID), UCase(CType(d, cText1).ID))
        End Function
    End Class

    ''' <summary>
    ''' One chapter line of the help index: ID and Text come from splitting the chapter part at its
    ''' first space, and Page holds the page number. Entries are ordered by ID, ignoring case as in
    ''' cText1.
    ''' </summary>
    Private Class cText2
        Inherits BTree1.Data
        Public ID As String
        Public Text As String
        Public Page As Integer
        Public Overrides Function Compare(ByRef d As BTree1.Data) As Short
            Compare = String.Compare(UCase(Me.ID), UCase(CType(d, cText2).ID))
        End Function
    End Class

    ''' <summary>
    ''' Browser name without ".exe" as returned by Check4PDF, or empty; F1 and GetParam4PDF branch
    ''' on it.
    ''' </summary>
    Public ReadOnly exe4pdf As String = ""
    ''' <summary>
    ''' Path of the help PDF, or empty when no such file exists; F1 refuses to run while it is
    ''' empty.
    ''' </summary>
    Public ReadOnly pdf As String = ""
    ''' <summary>
    ''' Chr(1) means not yet decided. PDF4Help sets it once, to "." or Chr(0), from the first
    ''' chapter ID it reads, and GetPage and GetChapter append it to a searched chapter that has no
    ''' dot.
    ''' </summary>
    Private pt4chapt As Char = Chr(1)

    ''' <summary>
    ''' Order matters: the table must be in bt1 before PDF4Help reads its "§" entry. A missing .tab
    ''' file ends the process right after the message, so no instance exists without its table.
    ''' </summary>
    Public Sub New(ByVal StartupPath As String, ByVal ProductName As String)
        Dim fl As String
        Dim lc As Char = GetUserLanguage()

        fl = GetUserFile(StartupPath & "\" & ProductName & "." & lc & ".tab")
        If IsFile(fl) = False Then
            MsgBox(".TAB file is missing", , "Tool4Form")
            Process.GetCurrentProcess.Kill()
        End If
        File2BTree1(fl)
        ' The browser probe and the chapter index are set up only when the PDF exists; otherwise
        ' pdf is cleared and help stays off.
        pdf = LSTR(fl, fl.Length - 3) & "pdf"
        If IsFile(pdf) = False Then
            pdf = ""
        Else
            exe4pdf = Check4PDF(exe4pdf)
            PDF4Help()
        End If
    End Sub

    ''' <summary>
    ''' Adds each trimmed line to bt1 when SplitLine finds a tab after a non-empty start; other
    ''' lines are skipped. A read error is shown in a message box and ends reading, keeping the
    ''' entries added so far.
    ''' </summary>
    Private Sub File2BTree1(ByVal fp As String)
        '-----------------------------------------
        Try
            Dim lin As String
            Dim t1 As New cText1
            Dim sr As New StreamReader(fp, enc)
            Do Until sr.EndOfStream = True
                lin = sr.ReadLine.Trim
                t1 = New cText1
                If SplitLine(lin, t1.ID, t1.Text) = True Then bt1.Add(t1)
            Loop
            sr.Close()
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' The "§" entry holds one chapter line per Chr(1)-separated part, each in the form chapter
    ''' part, tab, page number. The raw Text is split, not the Read2Text result. A part without
    ''' exactly one tab is skipped, and a non-numeric page makes CInt throw so the empty Catch drops
    ''' the part.
    ''' </summary>
    Private Sub PDF4Help()
        '---------------------
        Dim t As New cText1
        Dim t1 As cText1
        Dim par() As String
        t.ID = "§"
        t1 = bt1.Find(t, "=")
        If IsNothing(t1) Then
        Else
            Dim t2 As cText2
            Dim lin() As String
            lin = t1.Text.Split(Chr(1))
            For Each l As String In lin
                par = l.Split(ControlChars.Tab)
                Try
                    If par.Length <> 2 Then Continue For
                    t2 = New cText2
                    t2.Page = CInt(par(1))
                    ' Finds the first space in the chapter part; if there is none, Substring
                    ' reaches past the end and throws, and the Catch drops the part.
                    For pos As Integer = 0 To par(0).Length
                        If par(0).Substring(pos, 1) = " " Then
                            t2.ID = LSTR(par(0), pos)
                            t2.Text = RSTR(par(0), par(0).Length - pos)
                            ' Example: if the ID from the first line holds a dot, pt4chapt becomes
                            ' "." and a later search for chapter 3 looks for "3.".
                            If pt4chapt = Chr(1) Then
                                If t2.ID.IndexOf(".") < 0 Then pt4chapt = Chr(0) Else pt4chapt = "."
                            End If
                            bt2.Add(t2)
                            Exit For
                        End If
                    Next
                Catch ex As Exception
                End Try
            Next
        End If
    End Sub

    ''' <summary>
    ''' Splits at the first tab only; later tabs stay in text. Returns False, leaving id and text
    ''' untouched, when there is no tab or the tab is the first character. Example: "10.btnOK", a
    ''' tab, "OK^Closes the form" gives id "10.btnOK" and text "OK^Closes the form".
    ''' </summary>
    Private Function SplitLine(ByRef line As String, ByRef id As String, ByRef text As String) As Boolean
        Dim p1 As Integer

        SplitLine = False
        p1 = line.IndexOf(ControlChars.Tab)
        If p1 <= 0 Then
        Else
            id = line.Substring(0, p1).Trim
            text = line.Substring(p1 + 1, line.Length - p1 - 1).Trim
            SplitLine = True
        End If
    End Function

    ''' <summary>
    ''' Looks up id ignoring case and returns the text with each Chr(1) turned into a line break. A
    ''' missing id returns notext, which defaults to an empty string, so callers treat "" as not
    ''' found.
    ''' </summary>
    Public Function GetText(ByVal id As String, Optional ByVal notext As String = "") As String
        '----------------------------------------------------------------------------------------
        Dim t As New cText1
        Dim t1 As cText1

        t.ID = id
        t1 = bt1.Find(t, "=")
        If IsNothing(t1) Then
            GetText = notext
        Else
            GetText = Read2Text(t1.Text)
        End If
    End Function

    ''' <summary>
    ''' Fills the placeholders &amp;1, &amp;2 and so on with the parameters in order. Example: text
    ''' "File &amp;1 has &amp;2 lines" with "a.txt" and "12" gives "File a.txt has 12 lines". An
    ''' empty parameter is skipped but still uses up its number. A parameter whose placeholder never
    ''' matched is appended on a new line as "&amp;1=value".
    ''' </summary>
    Public Function GetMsg(ByVal id As String, ByVal ParamArray par() As String) As String
        '--------------------------------------------------------------------------------
        Dim msg As String = GetText(id)
        If par.Count = 0 Then Return msg
        Dim i As Integer = 1
        Dim j As Integer
        Dim f As String
        Dim ok As Boolean
        For Each p As String In par
            If p.Length > 0 Then
                j = 0
                ok = False
                f = "&" & i
                ' j moves past each hit. Par2Msg shifts it by the change in length, so the next
                ' search starts after the inserted value.
                Do While j < msg.Length
                    j = msg.IndexOf(f, j)
                    If j < 0 Then Exit Do Else If j >= 0 Then Par2Msg(p, f, msg, j, ok)
                    j += f.Length
                Loop
                If ok = False Then msg &= vbCrLf & f & "=" & p
            End If
            i += 1
        Next
        GetMsg = msg
    End Function

    ''' <summary>
    ''' Replaces f at position i in msg unless a digit follows it, so "&amp;1" never fills the
    ''' "&amp;1" inside "&amp;10". On success it moves i and sets ok, which GetMsg uses to decide
    ''' whether to append the value. Errors are shown in a message box.
    ''' </summary>
    Private Sub Par2Msg(ByRef par As String, ByRef f As String, ByRef msg As String, ByRef i As Integer, ByRef ok As Boolean)
        '-------------------------------------------------------------------------------------------------------------------
        Try
            If i + f.Length > msg.Length Then Exit Sub
            If i + f.Length <> msg.Length Then If IsNumeric(msg.Substring(i + f.Length, 1)) Then Exit Sub
            msg = msg.Remove(i, f.Length)
            msg = msg.Insert(i, par)
            ' The scan goes on behind the inserted value, so a value holding f is not filled again.
            i += par.Length - f.Length
            ok = True
        Catch ex As Exception
            MsgBox("Par2Msg=" & par & vbCrLf & "ex=" & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' The form's own entry is keyed by the form number alone, e.g. "10" for Print10, and gives the
    ''' caption. Top-level grids and list views get their column headers. Other controls get text
    ''' and tooltip and then their children, unless their Tag holds TEXT=OFF in any case, which
    ''' stops the walk below that control but not its own text. The MainMenu, when present, is
    ''' translated last.
    ''' </summary>
    Public Sub Text2Form(ByRef frm As Form, ByRef tip As ToolTip)
        '--------------------------------------------------------
        Dim ctl As Control
        Dim tiptext As String = ""

        frm.TopMost = True
        frm.KeyPreview = True
        frm.SuspendLayout()
        Dim txt As String = GetText(GetFormID(frm.Name))
        If txt = "" Then
        Else
            SplitValue(GetFormID(frm.Name), txt, frm.Text, tiptext)
        End If
        Select Case frm.FormBorderStyle
            Case System.Windows.Forms.FormBorderStyle.FixedToolWindow
                ' Tool windows get a leading space before the caption.
                frm.Text = " " & frm.Text
        End Select
        For Each ctl In frm.Controls
            Select Case ctl.GetType.Name
                ' Grids and list views only get their headers set. Their child controls are not
                ' walked. An old DataGrid has no DataGridView columns and is left as it is.
                Case "DataGridView", "DataGrid"
                    If TypeOf ctl Is DataGridView Then LoadGridViewHeader(frm, ctl, tip)
                Case "ListView"
                    LoadListViewHeader(frm, ctl, tip)
                Case Else
                    LoadText(ctl, frm, tip)
                    If InStr(UCase(ctl.Tag), "TEXT=OFF") = 0 Then
                        RunControls(ctl, frm, tip)
                    End If
            End Select
        Next
        If IsNothing(frm.Menu) Then
        Else
            LoadMenu(frm, frm.Menu.MenuItems)
        End If
    End Sub

    ''' <summary>
    ''' Walks all nested children depth first. Below the top level there is no Tag check and no
    ''' header handling, so every child only goes through LoadText.
    ''' </summary>
    Public Sub RunControls(ByRef c As Control, ByRef frm As Form, ByRef tip As ToolTip)
        '----------------------------------------------------------------------------
        Dim ctl As Control
        For Each ctl In c.Controls
            LoadText(ctl, frm, tip)
            RunControls(ctl, frm, tip)
        Next
    End Sub

    ''' <summary>
    ''' Collects the digits at the end of the name, scanning backward and never looking at the first
    ''' character, so "Print10" gives 10. A name with no trailing digits leaves n empty, and CInt
    ''' throws.
    ''' </summary>
    Private Function GetFormID(ByVal name As String) As Integer
        '------------------------------------------------------
        Dim c As Char
        Dim n As String = ""
        For i As Integer = name.Length - 1 To 1 Step -1
            c = name.Substring(i, 1)
            If IsNumeric(c) = False Then Exit For Else n = c & n
        Next
        GetFormID = CInt(n)
    End Function

    ''' <summary>
    ''' Tries three keys per column and takes the first that has text: number.grid.column name,
    ''' number.grid.one-based index, and number.column name. For form Print10, grid dgv and first
    ''' column colName these are "10.dgv.colName", "10.dgv.1" and "10.colName". The tooltip goes on
    ''' the column itself, and only when a ToolTip object was passed.
    ''' </summary>
    Private Sub LoadGridViewHeader(ByRef frm As Form, ByVal grid As DataGridView, ByRef tip As ToolTip)
        '--------------------------------------------------
        Dim t1 As String
        Dim tiptext As String
        For i As Integer = 0 To grid.Columns.Count - 1
            tiptext = ""
            t1 = GetText(GetFormID(frm.Name) & "." & grid.Name & "." & grid.Columns(i).Name)
            If t1 = "" Then t1 = GetText(GetFormID(frm.Name) & "." & grid.Name & "." & CStr(i + 1))
            If t1 = "" Then t1 = GetText(GetFormID(frm.Name) & "." & grid.Columns(i).Name)
            If t1 = "" Then
            Else
                SplitValue(grid.Columns(i).HeaderText, t1, grid.Columns(i).HeaderText, tiptext)
            End If
            If tiptext = "" Then
            Else
                If tip Is Nothing Then
                Else
                    grid.Columns(i).ToolTipText = tiptext
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same three-key search as LoadGridViewHeader, but list columns get no tooltip.
    ''' </summary>
    Private Sub LoadListViewHeader(ByRef frm As Form, ByRef list As ListView, ByRef tip As ToolTip)
        '------------------------------------------------------------------------------------------
        Dim t1 As String
        Dim tiptext As String
        For i As Integer = 0 To list.Columns.Count - 1
            tiptext = ""
            t1 = GetText(GetFormID(frm.Name) & "." & list.Name & "." & list.Columns(i).Name, "")
            If t1 = "" Then t1 = GetText(GetFormID(frm.Name) & "." & list.Name & "." & CStr(i + 1), "")
            If t1 = "" Then t1 = GetText(GetFormID(frm.Name) & "." & list.Columns(i).Name, "")
            If t1 = "" Then
            Else
                SplitValue(list.Columns(i).Text, t1, list.Columns(i).Text, tiptext)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Items are keyed by form number and the item's current text, e.g. "10.&amp;File", so the
    ''' untranslated text must match the key. Submenus are handled recursively, and any tooltip
    ''' segment is discarded.
    ''' </summary>
    Private Sub LoadMenu(ByRef frm As Form, items As Object)
        '-----------------------------------------------------
        Dim m As MenuItem
        For Each m In items
            Dim t As String = GetText(GetFormID(frm.Name) & "." & m.Text, "")
            If t <> "" Then
                SplitValue(m.Text, t, m.Text, Nothing)
            End If
            LoadMenu(frm, m.MenuItems) 'recursive
        Next
    End Sub

    ''' <summary>
    ''' Tries form number plus control name first, then form number plus the control's current text.
    ''' A tooltip is set only when tip is passed. Any exception is ignored, so one control cannot
    ''' stop the walk.
    ''' </summary>
    Private Sub LoadText(ByRef c As Control, ByRef frm As Form, ByRef tip As ToolTip)
        '--------------------------------------------------------------------------
        Dim tiptext As String = ""
        Dim txt As String = GetText(GetFormID(frm.Name) & "." & c.Name, "")

        Try
            If txt <> "" Then
                SplitValue(c.Name, txt, c.Text, tiptext)
            ElseIf c.Text Is Nothing Then
            Else
                txt = GetText(GetFormID(frm.Name) & "." & c.Text, "")
                If txt = "" Then
                Else
                    SplitValue(c.Text, txt, c.Text, tiptext)
                End If
            End If
            If tiptext = "" Then
            Else
                If tip Is Nothing Then
                Else
                    tip.SetToolTip(c, tiptext)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' value has the form "text^tooltip^help". The fourth argument receives the tooltip segment.
    ''' Example: "Print^Prints the list^§3.1" gives text "Print", tip "Prints the list" and help "§3.1".
    ''' </summary>
    Public Shared Sub SplitValue(ByVal id As String, ByVal value As String, ByRef text As String, ByRef tip As String,
                          Optional ByRef help As String = "")
        '-----------------------------------------------------------------------------------------------------------
        'Form names are formed by the function title + number + chapter (e.g.: Print10.1).
        'The translation text will then be saved without a chapter point (Print10).
        'If there are additional requirements for the control place, the chapter place may be specified (Print10.3.1),
        'for name Print. tb1 in the text Command 10.3. 1 is recognized as the chapter 10.3.1 and saved without 10.3.1 as a feature of the Print10 name. tb1 used.
        If IsDBNull(value) Then Exit Sub
        Dim p As String()
        Dim s As String
        ' help starts as "0", which GetParam4PDF reads as page 0 when no help segment follows.
        text = "" : tip = "" : help = "0"
        p = value.Split("^")
        Try
            text = p(0)
            ' One trailing line break is removed from text for each non-empty segment.
            For Each w In p
                If w.Length > 0 Then If RSTR(text, Len(vbCrLf)) = vbCrLf Then text = LSTR(text, Len(text) - Len(vbCrLf))
            Next
            ' Only the first later segment can become the tooltip. The first segment that starts
            ' with § or ! or is numeric becomes help and ends the scan. An empty segment makes
            ' Substring throw, and the Catch ends parsing: "Save^^§2" gives text "Save", no tip
            ' and help "0".
            For i As Integer = 1 To p.Length - 1
                s = p(i).Trim
                Select Case s.Substring(0, 1)
                    Case "§", "!"
                        help = s : Exit Sub
                    Case Else
                        If IsNumeric(s) Then help = s : Exit Sub
                        If i = 1 Then tip = s
                End Select
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Finds the widest item by selecting each one in turn and measuring cb.Text with the paint
    ''' Graphics. Width starts at 21 and grows by 21 when the list has more items than
    ''' MaxDropDownItems. The box is disabled while measuring, and a disabled box returns at once,
    ''' so a call raised during that time does nothing. The old selection is restored, and with
    ''' dropped True the list is opened afterward.
    ''' </summary>
    Private Sub SetDropDownWidth(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs, Optional ByVal dropped As Boolean = False)
        '----------------------------------------------------------------------------------------------------------------------------------------------
        Dim cb As ComboBox = sender
        If cb.Items.Count = 0 Then Exit Sub
        If cb.Enabled = False Then Exit Sub
        Dim si As Integer = cb.SelectedIndex
        Dim i As Integer
        Dim size As SizeF
        Dim wd As Integer = 21
        cb.Enabled = False
        For i = 0 To cb.Items.Count - 1
            cb.SelectedIndex = i
            size = e.Graphics.MeasureString(cb.Text, cb.Font)
            If size.Width > wd Then wd = size.Width
        Next
        If cb.Items.Count > cb.MaxDropDownItems Then wd += 21                     'mit Scroll
        cb.DropDownWidth = wd
        cb.SelectedIndex = si
        If dropped = True Then
            If cb.DroppedDown = False Then cb.DroppedDown = dropped
        End If
        cb.Enabled = True
    End Sub

    ''' <summary>
    ''' The form number comes from frm2 or, if that is empty, from frm1's name. A given name is
    ''' tried as "number.name" first, then the form entry. For chrome, msedge and brave, the PDF is
    ''' passed as a file URL with #page= or #nameddest=; any other exe4pdf gets param as it is. If
    ''' neither key exists, t stays Chr(0) and the browser starts with no argument.
    ''' </summary>
    Public Sub F1(ByRef frm1 As Form, Optional ByVal name As String = "", Optional frm2 As String = "")
        '---------------------------------------------------------------------------------------------
        Dim param As String
        Dim fid As String
        Dim t As Char
        If pdf.Length = 0 Then
            MsgBox("No PDF-Document recognized!")
            Exit Sub
        End If
        If frm2 = "" Then frm2 = frm1.Name
        fid = GetFormID(frm2)
        Select Case name.Length
            Case 0
                param = GetParam4PDF(fid, t)
            Case Else
                name = name.Trim
                param = GetParam4PDF(fid & "." & name, t)           'first try name
                If param.Length = 0 Then param = GetParam4PDF(fid, t) 'second try Form
        End Select
        ' A "!" entry has already shown its text as a message in GetParam4PDF and opens nothing.
        If t = "!" Then Exit Sub
        Select Case exe4pdf
            Case "chrome", "msedge", "brave"
                Select Case t
                    Case "#"
                        param = ControlChars.Quote & "file:///" & pdf & "#page=" & param & ControlChars.Quote
                    Case "§"
                        param = ControlChars.Quote & "file:///" & pdf & "#nameddest=" & param & ControlChars.Quote
                End Select
        End Select
        Start4Process(frm1, exe4pdf & ".exe", param, False)
    End Sub

    ''' <summary>
    ''' Returns the entry's help segment with a type: "#" for a page, "§" for a named destination,
    ''' "!" for a message. Numeric help, including the default "0" of an entry without a help
    ''' segment, is a page. A § chapter becomes a named destination on chrome and brave, a page from
    ''' bt2 on msedge, and page 0 otherwise. An empty result with type Chr(0) means there is no
    ''' entry.
    ''' </summary>
    Private Function GetParam4PDF(ByVal id As String, ByRef type As Char) As String
        '--------------------------------------------------------------------------
        Dim s As String
        Dim txt As String = ""
        Dim tiptext As String = ""
        type = Chr(0)
        s = GetText(id)
        If s.Length = 0 Then Return s
        ' s serves as both value and help. value is passed by value, so overwriting s with the
        ' help result does not disturb the parsing.
        SplitValue(id, s, txt, tiptext, s)
        If IsNumeric(s) = True Then type = "#" : Return s
        Select Case s.Substring(0, 1)
            Case "§"
                Select Case exe4pdf
                    Case "chrome", "brave"
                        s = GetChapter(s) : type = "§"
                    Case "msedge"
                        s = GetPage(s) : type = "#"
                    Case Else
                        s = 0 : type = "#"
                End Select
            Case "!"
                s = RSTR(s, s.Length - 1) : type = "!"
                MsgBox(s, MsgBoxStyle.Information, id)
            Case Else
                s = 0 : type = "#"
        End Select
        Return s
    End Function

    ''' <summary>
    ''' Returns the bt2 page of a § chapter, or 0 when it is not found or anything throws. A chapter
    ''' without a dot gets pt4chapt appended before the search.
    ''' </summary>
    Private Function GetPage(ByVal s As String) As Integer
        '-----------------------------------------------
        Dim t As New cText2
        Dim t2 As cText2
        Try
            s = RSTR(s, s.Length - 1).Trim
            If s.IndexOf(".") < 0 Then s &= pt4chapt
            t.ID = s
            t2 = bt2.Find(t, "=")
            If IsNothing(t2) = False Then Return t2.Page
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' Same lookup as GetPage, but returns the chapter's ID and Text joined, for use as the named
    ''' destination. On failure, the Integer 0 becomes "0".
    ''' </summary>
    Private Function GetChapter(ByVal s As String) As String
        '--------------------------------------------------
        Dim t As New cText2
        Dim t2 As cText2
        Try
            s = RSTR(s, s.Length - 1).Trim
            If s.IndexOf(".") < 0 Then s &= pt4chapt
            t.ID = s
            t2 = bt2.Find(t, "=")
            If IsNothing(t2) = False Then Return t2.ID & t2.Text
        Catch ex As Exception
        End Try
        Return 0
    End Function

    ''' <summary>
    ''' With an empty param the program starts with no argument. The process is waited for only when
    ''' wait is True. Errors appear in a critical message box titled with the program name.
    ''' </summary>
    Public Sub Start4Process(ByRef frm As Form, ByVal start As String, Optional ByVal param As String = "", Optional wait As Boolean = False)
        '------------------------------------------------------------------------------------------------------------------------------------
        Dim proc As Process

        Try
            ' The calling form is minimized first. It is restored when waited for and the process
            ' ran longer than a second, or when the start fails. Otherwise it stays minimized.
            frm.WindowState = FormWindowState.Minimized
            If param.Length = 0 Then
                proc = Process.Start(start)
            Else
                proc = Process.Start(start, param)
            End If
            If IsNothing(proc) Then Exit Sub
            If proc.HasExited = True Then Exit Sub
            If wait = False Then Exit Sub
            proc.WaitForExit()
            If DateDiff(DateInterval.Second, proc.StartTime, proc.ExitTime) > 1 Then frm.WindowState = FormWindowState.Normal
        Catch ex As Exception
            frm.WindowState = FormWindowState.Normal
            MsgBox(ex.Message, MsgBoxStyle.Critical, start)
        End Try
    End Sub

    ''' <summary>
    ''' Probes brave, chrome and msedge in that order by starting each one and killing the started
    ''' process at once. The first that starts without an exception is returned; otherwise the
    ''' result is an empty string.
    ''' </summary>
    Private Function Check4PDF(ByVal ex4pdf As String) As String
        '-------------------------------------------------------
        Dim p As Process
        Dim par As String = "brave;chrome;msedge"
        For Each p4pdf As String In Split(par, ";")
            Try
                p = Process.Start(p4pdf & ".exe")
                p.Kill()
                Return p4pdf
            Catch ex As Exception
            End Try
        Next
        Return ""
    End Function

    ''' <summary>
    ''' Chr(1) stands for a line break in stored text, so an entry fits on one .tab line.
    ''' </summary>
    Public Function Read2Text(ByRef read As String) As String
        '----------------------------
        Read2Text = read.Replace(Chr(1), vbCrLf)
    End Function
    ''' <summary>
    ''' Turns CR LF pairs back into Chr(1) for storage; a lone CR or LF is left as it is.
    ''' </summary>
    Public Function Text2Write(ByRef text As String) As String
        '----------------------------
        Text2Write = text.Replace(vbCrLf, Chr(1))
    End Function


End Class
