' Stand-in for FarPoint Spread for Windows Forms: the sheet model (SheetView, cells, rows, columns,
' headers). Values and formulas live in a ClosedXML worksheet, whose engine evaluates the formulas;
' cell types, colours, fonts, borders, sizes and spans are kept alongside.
Imports System.ComponentModel
Imports ClosedXML.Excel
Imports FarPoint.Win
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace FarPoint.Win.Spread
    ' Attributes of one cell, row or column (or header cell); unset members fall through.
    Friend Class Info
        Public CellType As BaseCellType
        Public Locked As Boolean?
        Public BackColor, ForeColor As Color
        Public Font As Font
        Public Note, Text, Formula As String
        Public Border As LineBorder
        Public Align As CellHorizontalAlignment
        Public Span As Integer
        Public Size As Integer = -1
        Public Hidden As Boolean
        Public Function Clone() As Info
            Return CType(MemberwiseClone(), Info)
        End Function
    End Class

    Public Class SheetView
        Implements ISupportInitialize
        Friend Owner As FpSpread
        Friend wb As XLWorkbook, mws As IXLWorksheet, Loaded As Boolean
        Friend cellInf, rowInf, colInf, hdrInf, hdrRowInf As Dictionary(Of Long, Info)
        Friend spans As List(Of Rectangle)
        Friend nRows, nCols, hRowCount As Integer
        Friend Skin As SheetSkin
        Friend ActR, ActC As Integer, Sel As Rectangle, HasSel As Boolean
        Private rowHdrVisible As Boolean
        Public SheetName As String = "Sheet1"
        Public ReferenceStyle As ReferenceStyle
        Public Protect As Boolean
        Public LockBackColor As Color
        Public ReadOnly ColumnHeader As ColumnHeader, RowHeader As RowHeader, TitleInfo As New TitleInfo
        Public ReadOnly Rows As RowCollection, Columns As ColumnCollection

        Public Sub New()
            ColumnHeader = New ColumnHeader(Me) : RowHeader = New RowHeader(Me)
            Rows = New RowCollection(Me) : Columns = New ColumnCollection(Me)
            Reset()
        End Sub

        Public Sub Reset()
            wb = Nothing : mws = Nothing : Loaded = False
            cellInf = New Dictionary(Of Long, Info) : rowInf = New Dictionary(Of Long, Info) : colInf = New Dictionary(Of Long, Info)
            hdrInf = New Dictionary(Of Long, Info) : hdrRowInf = New Dictionary(Of Long, Info) : spans = New List(Of Rectangle)
            nRows = 500 : nCols = 26 : hRowCount = 1 : rowHdrVisible = True : Protect = True
            ColumnHeader.AutoText = HeaderAutoText.Letters
            ReferenceStyle = ReferenceStyle.A1 : LockBackColor = Color.Empty : Skin = Nothing
            ActR = 0 : ActC = 0 : HasSel = False
            Touch()
        End Sub

        Friend ReadOnly Property Ws As IXLWorksheet
            Get
                If mws Is Nothing Then wb = New XLWorkbook : mws = wb.AddWorksheet("Sheet1")
                Return mws
            End Get
        End Property
        Friend Function X(r As Integer, c As Integer) As IXLCell
            Return Ws.Cell(r + 1, c + 1)
        End Function
        Friend Sub Touch()
            If Owner IsNot Nothing Then Owner.Invalidate()
        End Sub
        Friend Shared Function Key(r As Integer, c As Integer) As Long
            Return (CLng(r) << 16) Or c
        End Function
        Friend Shared Function Get1(d As Dictionary(Of Long, Info), k As Long, Optional create As Boolean = False) As Info
            Dim i As Info = Nothing
            If Not d.TryGetValue(k, i) AndAlso create Then i = New Info : d(k) = i
            Return i
        End Function

        ' Cell, then row, then column, then sheet default.
        Friend Function Eff(r As Integer, c As Integer) As Info
            Dim e As New Info
            For Each i In {Get1(cellInf, Key(r, c)), Get1(rowInf, r), Get1(colInf, c), Get1(colInf, -1)}
                If i Is Nothing Then Continue For
                If e.CellType Is Nothing Then e.CellType = i.CellType
                If Not e.Locked.HasValue Then e.Locked = i.Locked
                If e.BackColor.IsEmpty Then e.BackColor = i.BackColor
                If e.ForeColor.IsEmpty Then e.ForeColor = i.ForeColor
                If e.Font Is Nothing Then e.Font = i.Font
                If e.Border Is Nothing Then e.Border = i.Border
                If e.Align = CellHorizontalAlignment.General Then e.Align = i.Align
                If e.Note Is Nothing Then e.Note = i.Note
            Next
            Return e
        End Function
        Friend Function Editable(r As Integer, c As Integer) As Boolean
            Return Not (Protect AndAlso Eff(r, c).Locked.GetValueOrDefault)
        End Function

        Friend Function GetValue(r As Integer, c As Integer) As Object
            Dim v As XLCellValue
            Try
                v = X(r, c).Value
            Catch
                Return "#VALUE!"
            End Try
            Select Case v.Type
                Case XLDataType.Blank : Return Nothing
                Case XLDataType.Boolean : Return v.GetBoolean
                Case XLDataType.Number : Return v.GetNumber
                Case XLDataType.Text : Return v.GetText
                Case XLDataType.DateTime : Return v.GetDateTime
                Case Else : Return v.ToString
            End Select
        End Function
        Friend Function GetText(r As Integer, c As Integer) As String
            Dim v = GetValue(r, c), ct = Eff(r, c).CellType
            If ct IsNot Nothing Then Return ct.Format(v)
            If Loaded AndAlso v IsNot Nothing AndAlso Not TypeOf v Is String Then
                Try
                    If X(r, c).Style.NumberFormat.NumberFormatId <> 0 Then Return X(r, c).GetFormattedString()
                Catch
                End Try
            End If
            If TypeOf v Is Double Then Return CDbl(v).ToString()
            Return If(v Is Nothing, "", CStr(v))
        End Function
        Friend Sub SetText(r As Integer, c As Integer, t As String, Optional user As Boolean = False)
            If t Is Nothing Then t = ""
            Dim ct = Eff(r, c).CellType, d As Double
            If ct IsNot Nothing Then
                X(r, c).Value = ct.Parse(t, user)
            ElseIf t.Trim = "" Then
                X(r, c).Value = Blank.Value
            ElseIf BaseCellType.Num(t, d) AndAlso Not (t.TrimStart.StartsWith("0") AndAlso t.Trim.Length > 1 AndAlso Char.IsDigit(t.Trim()(1))) Then
                X(r, c).Value = d
            Else
                X(r, c).Value = t
            End If
            Touch()
        End Sub
        Friend Sub SetValue(r As Integer, c As Integer, v As Object)
            If v Is Nothing OrElse IsDBNull(v) Then
                X(r, c).Value = Blank.Value
            Else
                Try
                    X(r, c).Value = XLCellValue.FromObject(v, Globalization.CultureInfo.CurrentCulture)
                Catch
                    X(r, c).Value = v.ToString
                End Try
            End If
            Touch()
        End Sub
        Friend Function GetFormula(r As Integer, c As Integer) As String
            Dim x = Me.X(r, c)
            If Not x.HasFormula Then Return ""
            Return If(ReferenceStyle = ReferenceStyle.R1C1, x.FormulaR1C1, x.FormulaA1)
        End Function
        Friend Sub SetFormula(r As Integer, c As Integer, f As String, r1c1 As Boolean)
            If f IsNot Nothing AndAlso f.StartsWith("=") Then f = f.Substring(1)
            Dim x = Me.X(r, c)
            Try
                If String.IsNullOrEmpty(f) Then
                    x.Value = Blank.Value
                ElseIf r1c1 Then
                    x.FormulaR1C1 = TopDown(f)
                Else
                    x.FormulaA1 = f
                End If
            Catch
                x.Value = XLError.CellReference
            End Try
            Touch()
        End Sub

        ' Spread takes ranges given bottom-up (R[-1]C:R[-5]C); the ClosedXML engine fails on them.
        Private Shared Function TopDown(f As String) As String
            Dim p = "(\[-?\d+\]|\d*)"
            Dim n = Function(t As String) If(t = "", 0, CInt(t.Trim("["c, "]"c)))
            Dim later = Function(a As String, b As String) (a = "" OrElse a.StartsWith("[")) = (b = "" OrElse b.StartsWith("[")) AndAlso n(a) > n(b)
            Return Text.RegularExpressions.Regex.Replace(f, "(?<![A-Za-z])R" & p & "C" & p & ":R" & p & "C" & p,
                Function(m)
                    Dim g = Function(i As Integer) m.Groups(i).Value
                    Dim rs = If(later(g(1), g(3)), {g(3), g(1)}, {g(1), g(3)}), cs = If(later(g(2), g(4)), {g(4), g(2)}, {g(2), g(4)})
                    Return "R" & rs(0) & "C" & cs(0) & ":R" & rs(1) & "C" & cs(1)
                End Function)
        End Function

        ' Sizes in pixels; hidden rowInf and columns are 0 wide.
        Friend Function ColW(c As Integer) As Integer
            Dim i = Get1(colInf, c), d = Get1(colInf, -1)
            If i IsNot Nothing AndAlso i.Hidden Then Return 0
            If i IsNot Nothing AndAlso i.Size >= 0 Then Return i.Size
            Return If(d IsNot Nothing AndAlso d.Size >= 0, d.Size, 60)
        End Function
        Friend Function RowH(r As Integer) As Integer
            Dim i = Get1(rowInf, r)
            If i IsNot Nothing AndAlso i.Hidden Then Return 0
            Return If(i IsNot Nothing AndAlso i.Size >= 0, i.Size, 20)
        End Function

        Public Property RowCount As Integer
            Get
                Return nRows
            End Get
            Set(value As Integer)
                value = Math.Max(0, value)
                If value < nRows Then
                    Dim lr = If(mws Is Nothing, Nothing, mws.LastRowUsed(XLCellsUsedOptions.All)), lc = If(mws Is Nothing, Nothing, mws.LastColumnUsed(XLCellsUsedOptions.All))
                    If lr IsNot Nothing AndAlso lr.RowNumber > value Then mws.Range(value + 1, 1, lr.RowNumber, lc.ColumnNumber).Clear()
                    Drop(Function(r, c) r >= value, True)
                ElseIf value > nRows Then
                    For Each kv In colInf.ToList
                        If kv.Value.Formula IsNot Nothing Then
                            For r = nRows To value - 1 : SetFormula(r, CInt(kv.Key), kv.Value.Formula, True) : Next
                        End If
                    Next
                End If
                nRows = value
                If ActR >= nRows Then ActR = Math.Max(0, nRows - 1)
                Touch()
            End Set
        End Property
        Public Property ColumnCount As Integer
            Get
                Return nCols
            End Get
            Set(value As Integer)
                value = Math.Max(0, value)
                If value < nCols Then
                    Dim lr = If(mws Is Nothing, Nothing, mws.LastRowUsed(XLCellsUsedOptions.All)), lc = If(mws Is Nothing, Nothing, mws.LastColumnUsed(XLCellsUsedOptions.All))
                    If lc IsNot Nothing AndAlso lc.ColumnNumber > value Then mws.Range(1, value + 1, lr.RowNumber, lc.ColumnNumber).Clear()
                    Drop(Function(r, c) c >= value, False)
                End If
                nCols = value
                If ActC >= nCols Then ActC = Math.Max(0, nCols - 1)
                Touch()
            End Set
        End Property
        ' Removes cell attributes (and the row or column attributes) where gone(r, c).
        Private Sub Drop(gone As Func(Of Integer, Integer, Boolean), byRow As Boolean)
            For Each k In cellInf.Keys.ToList
                If gone(CInt(k >> 16), CInt(k And &HFFFF)) Then cellInf.Remove(k)
            Next
            Dim d = If(byRow, rowInf, colInf)
            For Each k In d.Keys.ToList
                If k >= 0 AndAlso gone(CInt(k), CInt(k)) Then d.Remove(k)
            Next
        End Sub
        ' Moves attributes when rowInf or columns are inserted (n > 0) or removed (n < 0) at index at.
        Private Sub Shift(byRow As Boolean, at As Integer, n As Integer)
            Dim mv = Function(i As Integer) As Integer
                         If i < at Then Return i
                         If n < 0 AndAlso i < at - n Then Return -1
                         Return i + n
                     End Function
            Dim nc As New Dictionary(Of Long, Info)
            For Each kv In cellInf
                Dim r = CInt(kv.Key >> 16), c = CInt(kv.Key And &HFFFF)
                If byRow Then r = mv(r) Else c = mv(c)
                If r >= 0 AndAlso c >= 0 Then nc(Key(r, c)) = kv.Value
            Next
            cellInf = nc
            Dim d = If(byRow, rowInf, colInf), nd As New Dictionary(Of Long, Info)
            For Each kv In d
                Dim i = If(kv.Key < 0, CInt(kv.Key), mv(CInt(kv.Key)))
                If kv.Key < 0 OrElse i >= 0 Then nd(i) = kv.Value
            Next
            If byRow Then rowInf = nd Else colInf = nd
            For i = spans.Count - 1 To 0 Step -1
                Dim s = spans(i), p = mv(If(byRow, s.Y, s.X))
                If p < 0 Then spans.RemoveAt(i) Else spans(i) = If(byRow, New Rectangle(s.X, p, s.Width, s.Height), New Rectangle(p, s.Y, s.Width, s.Height))
            Next
        End Sub
        Public Sub AddRows(row As Integer, count As Integer)
            Ws.Row(row + 1).InsertRowsAbove(count) : Shift(True, row, count) : nRows += count : Touch()
        End Sub
        Public Sub RemoveRows(row As Integer, count As Integer)
            Ws.Rows(row + 1, row + count).Delete() : Shift(True, row, -count) : nRows = Math.Max(0, nRows - count) : Touch()
        End Sub
        Public Sub AddColumns(column As Integer, count As Integer)
            Ws.Column(column + 1).InsertColumnsBefore(count) : Shift(False, column, count) : nCols += count : Touch()
        End Sub
        Public Sub RemoveColumns(column As Integer, count As Integer)
            Ws.Columns(column + 1, column + count).Delete() : Shift(False, column, -count) : nCols = Math.Max(0, nCols - count) : Touch()
        End Sub
        Public Sub CopyRange(fromRow As Integer, fromColumn As Integer, toRow As Integer, toColumn As Integer, rowCount As Integer, columnCount As Integer, dataOnly As Boolean)
            Ws.Range(fromRow + 1, fromColumn + 1, fromRow + rowCount, fromColumn + columnCount).CopyTo(X(toRow, toColumn))
            If Not dataOnly Then
                For r = 0 To rowCount - 1
                    For c = 0 To columnCount - 1
                        Dim i = Get1(cellInf, Key(fromRow + r, fromColumn + c))
                        If i IsNot Nothing Then cellInf(Key(toRow + r, toColumn + c)) = i.Clone
                    Next
                Next
            End If
            Touch()
        End Sub
        Public Sub AddSpanCell(row As Integer, column As Integer, rowCount As Integer, columnCount As Integer)
            spans.Add(New Rectangle(column, row, columnCount, rowCount)) : Touch()
        End Sub

        Public ReadOnly Property Cells(row As Integer, column As Integer) As Cell
            Get
                Return New Cell(Me, False, row, column, row, column)
            End Get
        End Property
        Public ReadOnly Property Cells(row As Integer, column As Integer, row2 As Integer, column2 As Integer) As Cell
            Get
                Return New Cell(Me, False, row, column, row2, column2)
            End Get
        End Property

        Public Sub SetColumnVisible(column As Integer, visible As Boolean)
            Get1(colInf, column, True).Hidden = Not visible : Touch()
        End Sub
        Public Sub SetRowVisible(row As Integer, visible As Boolean)
            Get1(rowInf, row, True).Hidden = Not visible : Touch()
        End Sub
        Public Sub SetColumnWidth(column As Integer, width As Integer)
            Get1(colInf, column, True).Size = width : Touch()
        End Sub
        Public Sub SetColumnLabel(row As Integer, column As Integer, label As String)
            Get1(hdrInf, Key(row, column), True).Text = label : Touch()
        End Sub
        Public Property RowHeaderVisible As Boolean
            Get
                Return rowHdrVisible
            End Get
            Set(value As Boolean)
                rowHdrVisible = value : Touch()
            End Set
        End Property

        Public Property ActiveRowIndex As Integer
            Get
                Return ActR
            End Get
            Set(value As Integer)
                ActR = value : Touch()
            End Set
        End Property
        Public Property ActiveColumnIndex As Integer
            Get
                Return ActC
            End Get
            Set(value As Integer)
                ActC = value : Touch()
            End Set
        End Property
        Public ReadOnly Property ActiveRow As Row
            Get
                Return New Row(Me, rowInf, ActR, ActR)
            End Get
        End Property
        Public ReadOnly Property ActiveColumn As Column
            Get
                Return New Column(Me, colInf, ActC, ActC)
            End Get
        End Property
        ''' <summary>
        ''' Gives at most 1 because this stub keeps only one selection rectangle, while Spread
        ''' itself can hold several selected ranges at once and counts each of them.
        ''' </summary>
        Public ReadOnly Property SelectionCount As Integer
            Get
                Return If(HasSel, 1, 0)
            End Get
        End Property
        Public Sub ClearSelection()
            HasSel = False : Touch()
        End Sub
        Friend ReadOnly Property SelOrActive As Rectangle
            Get
                Return If(HasSel, Sel, New Rectangle(ActC, ActR, 1, 1))
            End Get
        End Property

        Public Sub ClipboardCopy()
            Dim s = SelOrActive, sb As New Text.StringBuilder
            For r = s.Top To Math.Min(s.Bottom, nRows) - 1
                For c = s.Left To Math.Min(s.Right, nCols) - 1
                    If c > s.Left Then sb.Append(vbTab)
                    sb.Append(GetText(r, c))
                Next
                sb.Append(vbCrLf)
            Next
            If sb.Length > 0 Then Clipboard.SetText(sb.ToString)
        End Sub
        Public Sub ClipboardPaste()
            Dim t = Clipboard.GetText()
            If String.IsNullOrEmpty(t) Then Return
            Dim s = SelOrActive, lines = t.Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            For i = 0 To lines.Length - 1
                Dim f = lines(i).Split(ChrW(9))
                For j = 0 To f.Length - 1
                    Dim r = s.Top + i, c = s.Left + j
                    If r < nRows AndAlso c < nCols AndAlso Editable(r, c) Then SetText(r, c, f(j), True)
                Next
            Next
        End Sub

        ' Loads sheet sheetIndex of an Excel file into this sheet.
        Public Function OpenExcel(fileName As String, sheetIndex As Integer) As Boolean
            Dim w = Global.FarPoint.Excel.Book.Load(fileName)
            Bind(w, w.Worksheet(sheetIndex + 1))
            Return True
        End Function
        Friend Sub Bind(w As XLWorkbook, ws As IXLWorksheet)
            Reset()
            wb = w : mws = ws : Loaded = True : SheetName = ws.Name
            If w.ReferenceStyle = XLReferenceStyle.R1C1 Then ReferenceStyle = ReferenceStyle.R1C1
            Dim lr = ws.LastRowUsed(XLCellsUsedOptions.All), lc = ws.LastColumnUsed(XLCellsUsedOptions.All)
            nRows = If(lr Is Nothing, 0, lr.RowNumber) : nCols = If(lc Is Nothing, 0, lc.ColumnNumber)
            For c = 1 To nCols
                Dim col = ws.Column(c)
                If col.IsHidden Then Get1(colInf, c - 1, True).Hidden = True
                If Math.Abs(col.Width - ws.ColumnWidth) > 0.01 Then Get1(colInf, c - 1, True).Size = CInt(col.Width * 7 + 5)
            Next
            For r = 1 To nRows
                Dim row = ws.Row(r)
                If row.IsHidden Then Get1(rowInf, r - 1, True).Hidden = True
                If Math.Abs(row.Height - ws.RowHeight) > 0.01 Then Get1(rowInf, r - 1, True).Size = CInt(row.Height / 0.75)
            Next
            For Each m In ws.MergedRanges
                spans.Add(New Rectangle(m.FirstColumn.ColumnNumber - 1, m.FirstRow.RowNumber - 1, m.ColumnCount, m.RowCount))
            Next
        End Sub
        ' Copies this sheet into the workbook being saved.
        Friend Sub SaveTo(out As XLWorkbook, name As String, flags As Global.FarPoint.Excel.ExcelSaveFlags)
            Dim w = Ws.CopyTo(out, name)
            If (flags And Global.FarPoint.Excel.ExcelSaveFlags.NoFormulas) <> 0 Then
                For Each fc In w.CellsUsed(Function(k) k.HasFormula).ToList
                    Dim v As XLCellValue
                    Try
                        v = Ws.Cell(fc.Address.RowNumber, fc.Address.ColumnNumber).Value
                    Catch
                        v = XLError.IncompatibleValue
                    End Try
                    fc.Value = v
                Next
            End If
            For c = 0 To nCols - 1
                Dim i = Get1(colInf, c)
                If i Is Nothing Then Continue For
                If i.Hidden Then w.Column(c + 1).Hide()
                If i.Size >= 0 Then w.Column(c + 1).Width = Math.Max(0, (i.Size - 5) / 7)
            Next
            For Each k In rowInf.Keys
                If k >= 0 AndAlso rowInf(k).Hidden Then w.Row(CInt(k) + 1).Hide()
            Next
            If (flags And Global.FarPoint.Excel.ExcelSaveFlags.SaveCustomColumnHeaders) <> 0 AndAlso hRowCount > 0 Then
                w.Row(1).InsertRowsAbove(hRowCount)
                For Each kv In hdrInf
                    If kv.Value.Text IsNot Nothing Then w.Cell(CInt(kv.Key >> 16) + 1, CInt(kv.Key And &HFFFF) + 1).Value = kv.Value.Text
                Next
            End If
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' One cell or a block of cellInf (of the sheet or of its column header); a setter applies to all.
    Public Class Cell
        Private ReadOnly s As SheetView, hdr As Boolean, r1, c1, r2, c2 As Integer
        Friend Sub New(sheet As SheetView, header As Boolean, row As Integer, column As Integer, row2 As Integer, column2 As Integer)
            s = sheet : hdr = header : r1 = row : c1 = column : r2 = row2 : c2 = column2
        End Sub
        Private Function Info1() As Info
            Return SheetView.Get1(If(hdr, s.hdrInf, s.cellInf), SheetView.Key(r1, c1))
        End Function
        Private Sub Apply(a As Action(Of Info))
            For r = r1 To r2
                For c = c1 To c2
                    a(SheetView.Get1(If(hdr, s.hdrInf, s.cellInf), SheetView.Key(r, c), True))
                Next
            Next
            s.Touch()
        End Sub
        Private Sub Each1(a As Action(Of Integer, Integer))
            For r = r1 To r2
                For c = c1 To c2
                    a(r, c)
                Next
            Next
        End Sub

        Public Property Text As String
            Get
                If hdr Then Return If(Info1()?.Text, "")
                Return s.GetText(r1, c1)
            End Get
            Set(value As String)
                If hdr Then Apply(Sub(i) i.Text = value) Else Each1(Sub(r, c) s.SetText(r, c, value))
            End Set
        End Property
        Public Property Value As Object
            Get
                If hdr Then Return Info1()?.Text
                Return s.GetValue(r1, c1)
            End Get
            Set(value As Object)
                If hdr Then Apply(Sub(i) i.Text = CStr(value)) Else Each1(Sub(r, c) s.SetValue(r, c, value))
            End Set
        End Property
        Public Property Formula As String
            Get
                Return If(hdr, "", s.GetFormula(r1, c1))
            End Get
            Set(value As String)
                If hdr Then Return
                Dim r1c1 = s.ReferenceStyle = ReferenceStyle.R1C1
                If Not r1c1 AndAlso (r2 > r1 OrElse c2 > c1) Then
                    ' An A1 formula over a block is relative to its first cell.
                    s.SetFormula(r1, c1, value, False)
                    If Not s.X(r1, c1).HasFormula Then Return
                    value = s.X(r1, c1).FormulaR1C1 : r1c1 = True
                End If
                Each1(Sub(r, c) s.SetFormula(r, c, value, r1c1))
            End Set
        End Property
        Public Property CellType As BaseCellType
            Get
                Return Info1()?.CellType
            End Get
            Set(value As BaseCellType)
                Apply(Sub(i) i.CellType = value)
            End Set
        End Property
        Public Property Locked As Boolean
            Get
                Return s.Eff(r1, c1).Locked.GetValueOrDefault
            End Get
            Set(value As Boolean)
                Apply(Sub(i) i.Locked = value)
            End Set
        End Property
        Public Property BackColor As Color
            Get
                Return If(Info1()?.BackColor, Color.Empty)
            End Get
            Set(value As Color)
                Apply(Sub(i) i.BackColor = value)
            End Set
        End Property
        Public Property ForeColor As Color
            Get
                Return If(Info1()?.ForeColor, Color.Empty)
            End Get
            Set(value As Color)
                Apply(Sub(i) i.ForeColor = value)
            End Set
        End Property
        Public Property Font As Font
            Get
                Return Info1()?.Font
            End Get
            Set(value As Font)
                Apply(Sub(i) i.Font = value)
            End Set
        End Property
        Public Property Note As String
            Get
                Return If(Info1()?.Note, "")
            End Get
            Set(value As String)
                Apply(Sub(i) i.Note = value)
            End Set
        End Property
        Public Property Border As LineBorder
            Get
                Return Info1()?.Border
            End Get
            Set(value As LineBorder)
                Apply(Sub(i) i.Border = value)
            End Set
        End Property
        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return If(Info1()?.Align, CellHorizontalAlignment.General)
            End Get
            Set(value As CellHorizontalAlignment)
                Apply(Sub(i) i.Align = value)
            End Set
        End Property
        Public Property ColumnSpan As Integer
            Get
                Return Math.Max(1, If(Info1()?.Span, 1))
            End Get
            Set(value As Integer)
                If hdr Then Apply(Sub(i) i.Span = value) Else s.AddSpanCell(r1, c1, 1, value)
            End Set
        End Property
    End Class

    ''' Rows and columns (one, or a block for Columns(a, b)); Index is the first.
    Public Class Row
        Friend ReadOnly s As SheetView, d As Dictionary(Of Long, Info), a, b As Integer
        Friend Sub New(sheet As SheetView, dict As Dictionary(Of Long, Info), first As Integer, last As Integer)
            s = sheet : d = dict : a = first : b = last
        End Sub
        Friend Function Info1() As Info
            Return SheetView.Get1(d, a)
        End Function
        Friend Sub Apply(f As Action(Of Info))
            For i = a To b : f(SheetView.Get1(d, i, True)) : Next
            s.Touch()
        End Sub
        Public ReadOnly Property Index As Integer
            Get
                Return a
            End Get
        End Property
        Public Property Font As Font
            Get
                Return Info1()?.Font
            End Get
            Set(value As Font)
                Apply(Sub(i) i.Font = value)
            End Set
        End Property
        Public Property Locked As Boolean
            Get
                Return If(Info1()?.Locked, False)
            End Get
            Set(value As Boolean)
                Apply(Sub(i) i.Locked = value)
            End Set
        End Property
        Public Property Border As LineBorder
            Get
                Return Info1()?.Border
            End Get
            Set(value As LineBorder)
                Apply(Sub(i) i.Border = value)
            End Set
        End Property
    End Class

    Public Class Column
        Inherits Row
        Friend Sub New(sheet As SheetView, dict As Dictionary(Of Long, Info), first As Integer, last As Integer)
            MyBase.New(sheet, dict, first, last)
        End Sub
        Public Property Width As Single
            Get
                Dim i = Info1()
                If a < 0 Then Return If(i IsNot Nothing AndAlso i.Size >= 0, i.Size, 60)
                Return If(i IsNot Nothing AndAlso i.Size >= 0, i.Size, s.Columns.Default.Width)
            End Get
            Set(value As Single)
                Apply(Sub(i) i.Size = CInt(value))
            End Set
        End Property
        Public Property Visible As Boolean
            Get
                Return Not If(Info1()?.Hidden, False)
            End Get
            Set(value As Boolean)
                Apply(Sub(i) i.Hidden = Not value)
            End Set
        End Property
        Public Property CellType As BaseCellType
            Get
                Return Info1()?.CellType
            End Get
            Set(value As BaseCellType)
                Apply(Sub(i) i.CellType = value)
            End Set
        End Property
        Public Property HorizontalAlignment As CellHorizontalAlignment
            Get
                Return If(Info1()?.Align, CellHorizontalAlignment.General)
            End Get
            Set(value As CellHorizontalAlignment)
                Apply(Sub(i) i.Align = value)
            End Set
        End Property
        ' A column formula (R1C1 form) fills every row, including rowInf added later.
        Public Property Formula As String
            Get
                Return If(Info1()?.Formula, "")
            End Get
            Set(value As String)
                Dim r1c1 = s.ReferenceStyle = ReferenceStyle.R1C1
                For c = a To b
                    Dim f = value
                    If Not r1c1 Then s.SetFormula(0, c, value, False) : f = s.X(0, c).FormulaR1C1
                    SheetView.Get1(d, c, True).Formula = f
                    For r = 0 To s.nRows - 1 : s.SetFormula(r, c, f, True) : Next
                Next
            End Set
        End Property
        ' The text in the column header's last row.
        Public Property Label As String
            Get
                Return s.ColumnHeader.Cells(s.ColumnHeader.RowCount - 1, a).Text
            End Get
            Set(value As String)
                s.ColumnHeader.Cells(Math.Max(0, s.ColumnHeader.RowCount - 1), a, Math.Max(0, s.ColumnHeader.RowCount - 1), b).Text = value
            End Set
        End Property
    End Class

    Public Class RowCollection
        Private ReadOnly s As SheetView, hdr As Boolean
        Friend Sub New(sheet As SheetView, Optional header As Boolean = False)
            s = sheet : hdr = header
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As Row
            Get
                Return New Row(s, If(hdr, s.hdrRowInf, s.rowInf), index, index)
            End Get
        End Property
        Public Property Count As Integer
            Get
                Return If(hdr, s.hRowCount, s.RowCount)
            End Get
            Set(value As Integer)
                If hdr Then s.ColumnHeader.RowCount = value Else s.RowCount = value
            End Set
        End Property
    End Class

    Public Class ColumnCollection
        Private ReadOnly s As SheetView
        Friend Sub New(sheet As SheetView)
            s = sheet
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As Column
            Get
                Return New Column(s, s.colInf, index, index)
            End Get
        End Property
        Default Public ReadOnly Property Item(first As Integer, last As Integer) As Column
            Get
                Return New Column(s, s.colInf, first, last)
            End Get
        End Property
        Public ReadOnly Property [Default] As Column
            Get
                Return New Column(s, s.colInf, -1, -1)
            End Get
        End Property
        Public Property Count As Integer
            Get
                Return s.ColumnCount
            End Get
            Set(value As Integer)
                s.ColumnCount = value
            End Set
        End Property
        Public Sub Remove(index As Integer, count As Integer)
            s.RemoveColumns(index, count)
        End Sub
    End Class

    Public Class ColumnHeader
        Private ReadOnly s As SheetView
        Public AutoText As HeaderAutoText
        Public ReadOnly Rows As RowCollection
        Friend Sub New(sheet As SheetView)
            s = sheet : Rows = New RowCollection(sheet, True)
        End Sub
        Public Property RowCount As Integer
            Get
                Return s.hRowCount
            End Get
            Set(value As Integer)
                s.hRowCount = Math.Max(0, value) : s.Touch()
            End Set
        End Property
        Public ReadOnly Property Cells(row As Integer, column As Integer) As Cell
            Get
                Return New Cell(s, True, row, column, row, column)
            End Get
        End Property
        Public ReadOnly Property Cells(row As Integer, column As Integer, row2 As Integer, column2 As Integer) As Cell
            Get
                Return New Cell(s, True, row, column, row2, column2)
            End Get
        End Property
        Public ReadOnly Property Columns As ColumnCollection
            Get
                Return s.Columns
            End Get
        End Property
    End Class

    Public Class RowHeader
        Private ReadOnly s As SheetView
        Friend Sub New(sheet As SheetView)
            s = sheet
        End Sub
        Public Property Visible As Boolean
            Get
                Return s.RowHeaderVisible
            End Get
            Set(value As Boolean)
                s.RowHeaderVisible = value
            End Set
        End Property
    End Class

    Public Class TitleInfo
        Public Visible As Boolean
    End Class
End Namespace
