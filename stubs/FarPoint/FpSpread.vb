' Stand-in for FarPoint Spread for Windows Forms: the FpSpread control. It draws the active sheet with
' its headers, scroll bars and a tab per sheet, edits cells in place and raises the events the
' program handles; Excel files are read and written through ClosedXML.
Imports System.ComponentModel
Imports ClosedXML.Excel
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.Model

Namespace FarPoint.Win.Spread
    Public Class ChangeEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' The event carries only the row and column of the changed cell, while FarPoint's
        ''' ChangeEventArgs also exposes the sheet view as View, which handlers cannot read from
        ''' this stub.
        ''' </summary>
        Public ReadOnly Row, Column As Integer
        Friend Sub New(r As Integer, c As Integer)
            Row = r : Column = c
        End Sub
    End Class
    Public Class EditorNotifyEventArgs
        Inherits EventArgs
        Public ReadOnly Row, Column As Integer
        Friend Sub New(r As Integer, c As Integer)
            Row = r : Column = c
        End Sub
    End Class
    Public Class CellClickEventArgs
        Inherits EventArgs
        ''' <summary>
        ''' Unlike FarPoint's CellClickEventArgs, these arguments have no View, so a handler learns
        ''' the cell and the header flags but not which sheet was clicked.
        ''' </summary>
        Public ReadOnly Row, Column As Integer, Button As MouseButtons, ColumnHeader, RowHeader As Boolean
        Friend Sub New(r As Integer, c As Integer, b As MouseButtons, ch As Boolean, rh As Boolean)
            Row = r : Column = c : Button = b : ColumnHeader = ch : RowHeader = rh
        End Sub
    End Class
    Public Class SelectionChangedEventArgs
        Inherits EventArgs
        Public ReadOnly Range As CellRange
        Friend Sub New(rg As CellRange)
            Range = rg
        End Sub
    End Class

    Public Class SheetViewCollection
        Private ReadOnly o As FpSpread
        Friend ReadOnly L As New List(Of SheetView)
        Friend Sub New(owner As FpSpread)
            o = owner
        End Sub
        Default Public ReadOnly Property Item(index As Integer) As SheetView
            Get
                Return L(index)
            End Get
        End Property
        Public Property Count As Integer
            Get
                Return L.Count
            End Get
            Set(value As Integer)
                While L.Count < value : Add(New SheetView With {.SheetName = "Sheet" & (L.Count + 1)}) : End While
                While L.Count > Math.Max(0, value) : L.RemoveAt(L.Count - 1) : End While
                o.Fix()
            End Set
        End Property
        Public Sub AddRange(sheets As SheetView())
            For Each s In sheets : Add(s) : Next
        End Sub
        Friend Sub Add(s As SheetView)
            s.Owner = o : L.Add(s) : o.Fix()
        End Sub
    End Class

    ''' Colours for the sheets of a spread: back, cell back, cell fore, grid line, header back, header
    ''' fore, selection back, selection fore.
    Public Class SheetSkin
        Friend ReadOnly C As Color(), Lines As GridLines
        ''' <summary>
        ''' Only the eight colours and the grid-line setting are kept; name, color9, color10 and the
        ''' five flags are ignored here, whereas FarPoint's SheetSkin keeps its name and its other
        ''' settings.
        ''' </summary>
        Public Sub New(name As String, backColor As Color, cellBackColor As Color, cellForeColor As Color, gridLineColor As Color,
                       gridLines As GridLines, headerBackColor As Color, headerForeColor As Color, selectionBackColor As Color,
                       selectionForeColor As Color, color9 As Color, color10 As Color, flag1 As Boolean, flag2 As Boolean,
                       flag3 As Boolean, flag4 As Boolean, flag5 As Boolean)
            C = {backColor, cellBackColor, cellForeColor, gridLineColor, headerBackColor, headerForeColor, selectionBackColor, selectionForeColor}
            Lines = gridLines
        End Sub
        Public Sub Apply(spread As FpSpread)
            For Each s In spread.Sheets.L : s.Skin = Me : Next
            spread.Invalidate()
        End Sub
    End Class

    Public Class FpSpread
        Inherits Control
        Implements ISupportInitialize
        Private Const RH As Integer = 20
        Private ReadOnly vs As New VScrollBar, hs As New HScrollBar, tb As New TextBox, cb As New ComboBox
        Private act As Integer, ed As Control, edR, edC As Integer, dragging As Boolean
        Private anchor As Point, downBtn As New Point(-1, -1), boldFont As Font
        Public ReadOnly Sheets As SheetViewCollection
        Public EditModeReplace, AllowDragFill As Boolean
        Private policy As TabStripPolicy
        Public Event Change As EventHandler(Of ChangeEventArgs)
        Public Event ButtonClicked As EventHandler(Of EditorNotifyEventArgs)
        Public Event CellClick As EventHandler(Of CellClickEventArgs)
        Public Event CellDoubleClick As EventHandler(Of CellClickEventArgs)
        Public Event SelectionChanged As EventHandler(Of SelectionChangedEventArgs)

        Public Sub New()
            SetStyle(ControlStyles.UserPaint Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or
                     ControlStyles.Selectable Or ControlStyles.ResizeRedraw, True)
            Sheets = New SheetViewCollection(Me)
            tb.BorderStyle = BorderStyle.None : tb.Visible = False
            cb.DropDownStyle = ComboBoxStyle.DropDownList : cb.Visible = False
            Controls.AddRange(New Control() {vs, hs, tb, cb})
            AddHandler vs.ValueChanged, AddressOf Scrolled
            AddHandler hs.ValueChanged, AddressOf Scrolled
            AddHandler tb.KeyDown, AddressOf EdKey
            AddHandler cb.KeyDown, AddressOf EdKey
            AddHandler tb.PreviewKeyDown, Sub(o, e) e.IsInputKey = True
            AddHandler tb.Leave, Sub() EndEdit(True)
            AddHandler cb.SelectionChangeCommitted, Sub()
                                                        EndEdit(True) : Focus()
                                                    End Sub
        End Sub

        Public ReadOnly Property ActiveSheet As SheetView
            Get
                If Sheets.Count = 0 Then Sheets.Add(New SheetView)
                Return Sheets(Math.Min(act, Sheets.Count - 1))
            End Get
        End Property
        Public Property ActiveSheetIndex As Integer
            Get
                Return act
            End Get
            Set(value As Integer)
                EndEdit(True)
                If value <> act Then vs.Value = 0 : hs.Value = 0
                act = value : Fix()
            End Set
        End Property
        Public Property TabStripPolicy As TabStripPolicy
            Get
                Return policy
            End Get
            Set(value As TabStripPolicy)
                policy = value : Fix()
            End Set
        End Property
        Public Sub Reset()
            EndEdit(False) : Sheets.L.Clear() : act = 0 : vs.Value = 0 : hs.Value = 0
            Sheets.Add(New SheetView)
        End Sub
        ''' <summary>
        ''' flags is ignored and every worksheet is imported, whereas in FarPoint Spread the open
        ''' flags decide what is read. The result here is always True, and a file that cannot be
        ''' opened throws from Book.Load instead.
        ''' </summary>
        Public Function OpenExcel(fileName As String, Optional flags As Global.FarPoint.Excel.ExcelOpenFlags = 0) As Boolean
            Dim w = Global.FarPoint.Excel.Book.Load(fileName)
            EndEdit(False) : Sheets.L.Clear() : act = 0 : vs.Value = 0 : hs.Value = 0
            For Each ws In w.Worksheets
                Dim s As New SheetView : s.Bind(w, ws) : Sheets.Add(s)
            Next
            Return True
        End Function
        Public Function SaveExcel(fileName As String, flags As Global.FarPoint.Excel.ExcelSaveFlags) As Boolean
            EndEdit(True)
            Global.FarPoint.Excel.Book.Save(Sheets.L, fileName, flags)
            Return True
        End Function
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Friend Sub Fix()
            act = Math.Max(0, Math.Min(act, Sheets.Count - 1))
            Place() : Invalidate()
        End Sub
        Private Function ShowTabs() As Boolean
            Return policy = TabStripPolicy.Always OrElse (policy = TabStripPolicy.AsNeeded AndAlso Sheets.Count > 1)
        End Function
        Private Function TabW() As Integer
            Return If(ShowTabs(), Math.Min(ClientSize.Width \ 2, Sheets.Count * 80 + 4), 0)
        End Function
        Private Sub Place()
            Dim sw = SystemInformation.VerticalScrollBarWidth, sh = SystemInformation.HorizontalScrollBarHeight, tw = TabW()
            vs.SetBounds(ClientSize.Width - sw, 0, sw, Math.Max(0, ClientSize.Height - sh))
            hs.SetBounds(tw, ClientSize.Height - sh, Math.Max(0, ClientSize.Width - sw - tw), sh)
        End Sub
        Protected Overrides Sub OnResize(e As EventArgs)
            MyBase.OnResize(e) : Place()
        End Sub
        Private Function DataRect(s As SheetView) As Rectangle
            Dim x = If(s.RowHeaderVisible, 40, 0), y = s.hRowCount * RH
            Return New Rectangle(x, y, Math.Max(0, vs.Left - x), Math.Max(0, hs.Top - y))
        End Function
        Private Sub Scrolled(sender As Object, e As EventArgs)
            EndEdit(True) : Invalidate()
        End Sub
        Private Shared Sub SetBar(b As ScrollBar, n As Integer, page As Integer)
            page = Math.Max(1, page)
            Dim mx = Math.Max(0, n - 1)
            If b.Maximum <> mx Then b.Maximum = mx
            If b.LargeChange <> page Then b.LargeChange = page
            If b.Value > Math.Max(0, mx - page + 1) Then b.Value = Math.Max(0, mx - page + 1)
        End Sub

        ' Start of row r (or the end of row r - 1) relative to the scroll position; clipped to the area.
        Private Function Pos(first As Integer, i As Integer, size As Func(Of Integer, Integer), a As Integer, b As Integer) As Integer
            Dim p = a
            If i >= first Then
                For k = first To i - 1
                    p += size(k)
                    If p > b Then Return b + 1
                Next
            Else
                For k = i To first - 1
                    p -= size(k)
                    If p < a Then Return a - 1
                Next
            End If
            Return p
        End Function
        Private Function Span(s As SheetView, r As Integer, c As Integer) As Rectangle
            For Each sp In s.spans
                If sp.Contains(c, r) Then Return sp
            Next
            Return New Rectangle(c, r, 1, 1)
        End Function
        Private Function Bounds(s As SheetView, g As Rectangle) As Rectangle
            Dim dr = DataRect(s)
            Dim x1 = Pos(hs.Value, g.Left, AddressOf s.ColW, dr.Left, dr.Right), x2 = Pos(hs.Value, g.Right, AddressOf s.ColW, dr.Left, dr.Right)
            Dim y1 = Pos(vs.Value, g.Top, AddressOf s.RowH, dr.Top, dr.Bottom), y2 = Pos(vs.Value, g.Bottom, AddressOf s.RowH, dr.Top, dr.Bottom)
            Return Rectangle.FromLTRB(x1, y1, x2, y2)
        End Function
        ' Visible items from first on: {index, position, size}.
        Private Shared Function Axis(first As Integer, n As Integer, size As Func(Of Integer, Integer), a As Integer, b As Integer) As List(Of Integer())
            Dim l As New List(Of Integer()), p = a, i = first
            While i < n AndAlso p < b
                Dim z = size(i)
                If z > 0 Then l.Add({i, p, z}) : p += z
                i += 1
            End While
            Return l
        End Function

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            Dim g = e.Graphics, s = ActiveSheet, sk = s.Skin
            g.Clear(If(sk Is Nothing OrElse sk.C(0).IsEmpty, Color.Gainsboro, sk.C(0)))
            Dim dr = DataRect(s)
            SetBar(vs, s.nRows, dr.Height \ RH) : SetBar(hs, s.nCols, dr.Width \ 60)
            Dim rws = Axis(vs.Value, s.nRows, AddressOf s.RowH, dr.Top, dr.Bottom)
            Dim cls = Axis(hs.Value, s.nCols, AddressOf s.ColW, dr.Left, dr.Right)
            Dim grid As New Pen(If(sk Is Nothing OrElse sk.C(3).IsEmpty, Color.LightGray, sk.C(3)))
            Dim drawn As New HashSet(Of Long)
            g.SetClip(dr)
            For Each rw In rws
                For Each cl In cls
                    Dim sp = Span(s, rw(0), cl(0))
                    If sp.Width * sp.Height = 1 Then
                        DrawCell(g, s, rw(0), cl(0), New Rectangle(cl(1), rw(1), cl(2), rw(2)), grid)
                    ElseIf drawn.Add(SheetView.Key(sp.Top, sp.Left)) Then
                        DrawCell(g, s, sp.Top, sp.Left, Bounds(s, sp), grid)
                    End If
                Next
            Next
            If s.HasSel Then
                Dim rc = Bounds(s, s.Sel)
                Using b As New SolidBrush(Color.FromArgb(60, If(sk Is Nothing OrElse sk.C(6).IsEmpty, Color.RoyalBlue, sk.C(6))))
                    g.FillRectangle(b, rc)
                End Using
            End If
            If s.ActR < s.nRows AndAlso s.ActC < s.nCols Then
                Dim rc = Bounds(s, Span(s, s.ActR, s.ActC))
                Using p As New Pen(Color.Black, 2) : g.DrawRectangle(p, rc.X + 1, rc.Y + 1, rc.Width - 2, rc.Height - 2) : End Using
            End If
            g.ResetClip()
            DrawHeaders(g, s, dr, rws, cls)
            If ShowTabs() Then
                Dim tw = TabW(), w = tw \ Math.Max(1, Sheets.Count)
                For i = 0 To Sheets.Count - 1
                    Dim rc As New Rectangle(i * w, hs.Top, w, hs.Height)
                    g.FillRectangle(If(i = act, Brushes.White, SystemBrushes.Control), rc)
                    g.DrawRectangle(SystemPens.ControlDark, rc.X, rc.Y, rc.Width - 1, rc.Height - 1)
                    TextRenderer.DrawText(g, Sheets(i).SheetName, Font, rc, Color.Black, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix)
                Next
            End If
            grid.Dispose()
        End Sub

        Private Sub DrawCell(g As Graphics, s As SheetView, r As Integer, c As Integer, rc As Rectangle, grid As Pen)
            Dim inf = s.Eff(r, c), ct = inf.CellType, sk = s.Skin
            Dim back = inf.BackColor
            If back.IsEmpty AndAlso s.Protect AndAlso inf.Locked.GetValueOrDefault Then back = s.LockBackColor
            If back.IsEmpty AndAlso s.Loaded Then back = XlFill(s, r, c)
            If back.IsEmpty Then back = If(sk Is Nothing OrElse sk.C(1).IsEmpty, Color.White, sk.C(1))
            Using b As New SolidBrush(back) : g.FillRectangle(b, rc) : End Using
            If sk Is Nothing OrElse sk.Lines <> GridLines.None Then
                g.DrawLine(grid, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                g.DrawLine(grid, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            End If
            Dim font = If(inf.Font, If(s.Loaded AndAlso XlBold(s, r, c), Bold(), Me.Font))
            If TypeOf ct Is ButtonCellType Then
                DirectCast(ct, ButtonCellType).Draw(g, rc, downBtn = New Point(c, r), font)
            ElseIf TypeOf ct Is CheckBoxCellType Then
                Dim v = s.GetValue(r, c), ticked = (TypeOf v Is Boolean AndAlso CBool(v)) OrElse (TypeOf v Is Double AndAlso CDbl(v) <> 0)
                ControlPaint.DrawCheckBox(g, New Rectangle(rc.X + (rc.Width - 13) \ 2, rc.Y + (rc.Height - 13) \ 2, 13, 13),
                                          If(ticked, ButtonState.Checked, ButtonState.Normal) Or ButtonState.Flat)
            Else
                Dim t = s.GetText(r, c)
                If t <> "" Then
                    Dim al = inf.Align
                    If al = CellHorizontalAlignment.General Then
                        al = If(If(ct Is Nothing, TypeOf s.GetValue(r, c) Is Double, ct.RightAligned), CellHorizontalAlignment.Right, CellHorizontalAlignment.Left)
                    End If
                    Dim fl = TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix Or
                             If(al = CellHorizontalAlignment.Right, TextFormatFlags.Right, If(al = CellHorizontalAlignment.Center, TextFormatFlags.HorizontalCenter, TextFormatFlags.Left))
                    Dim fore = If(Not inf.ForeColor.IsEmpty, inf.ForeColor, If(sk Is Nothing OrElse sk.C(2).IsEmpty, Color.Black, sk.C(2)))
                    TextRenderer.DrawText(g, t, font, Rectangle.Inflate(rc, -2, 0), fore, fl)
                End If
            End If
            If Not String.IsNullOrEmpty(inf.Note) Then g.FillPolygon(Brushes.Red, {New Point(rc.Right - 6, rc.Top), New Point(rc.Right - 1, rc.Top), New Point(rc.Right - 1, rc.Top + 5)})
            If inf.Border IsNot Nothing Then inf.Border.Draw(g, rc)
        End Sub
        Private Function Bold() As Font
            If boldFont Is Nothing OrElse Not boldFont.FontFamily.Equals(Font.FontFamily) Then boldFont = New Font(Font, FontStyle.Bold)
            Return boldFont
        End Function
        Private Shared Function XlBold(s As SheetView, r As Integer, c As Integer) As Boolean
            Try
                Return s.X(r, c).Style.Font.Bold
            Catch
                Return False
            End Try
        End Function
        Private Shared Function XlFill(s As SheetView, r As Integer, c As Integer) As Color
            Try
                Dim f = s.X(r, c).Style.Fill
                If f.PatternType <> XLFillPatternValues.None AndAlso f.BackgroundColor.ColorType = XLColorType.Color Then Return f.BackgroundColor.Color
            Catch
            End Try
            Return Color.Empty
        End Function

        Private Sub DrawHeaders(g As Graphics, s As SheetView, dr As Rectangle, rws As List(Of Integer()), cls As List(Of Integer()))
            Dim sk = s.Skin
            Dim back = If(sk Is Nothing OrElse sk.C(4).IsEmpty, SystemColors.Control, sk.C(4))
            Dim fore = If(sk Is Nothing OrElse sk.C(5).IsEmpty, Color.Black, sk.C(5))
            Dim fl = TextFormatFlags.VerticalCenter Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix
            Using b As New SolidBrush(back)
                g.FillRectangle(b, 0, 0, dr.Right, dr.Top)
                g.FillRectangle(b, 0, 0, dr.Left, dr.Bottom)
                g.SetClip(New Rectangle(dr.Left, 0, dr.Width, dr.Top))
                For hr = 0 To s.hRowCount - 1
                    Dim skip = 0
                    For Each cl In cls
                        If skip > 0 Then skip -= 1 : Continue For
                        Dim inf = SheetView.Get1(s.hdrInf, SheetView.Key(hr, cl(0))), rc As New Rectangle(cl(1), hr * RH, cl(2), RH)
                        If inf IsNot Nothing AndAlso inf.Span > 1 Then
                            rc = Rectangle.FromLTRB(rc.Left, rc.Top, Pos(hs.Value, cl(0) + inf.Span, AddressOf s.ColW, dr.Left, dr.Right), rc.Bottom)
                            skip = cls.Where(Function(k) k(0) > cl(0) AndAlso k(0) < cl(0) + inf.Span).Count
                        End If
                        Dim t = inf?.Text
                        If t Is Nothing AndAlso hr = s.hRowCount - 1 Then
                            t = If(s.ColumnHeader.AutoText = HeaderAutoText.Letters, Letters(cl(0)), If(s.ColumnHeader.AutoText = HeaderAutoText.Numbers, CStr(cl(0) + 1), ""))
                        End If
                        Dim f = If(inf?.Font, If(SheetView.Get1(s.hdrRowInf, hr)?.Font, Font))
                        g.FillRectangle(b, rc)
                        g.DrawRectangle(SystemPens.ControlDark, rc.X - 1, rc.Y - 1, rc.Width, rc.Height)
                        Dim al = If(inf Is Nothing, CellHorizontalAlignment.General, inf.Align)
                        TextRenderer.DrawText(g, t, f, Rectangle.Inflate(rc, -2, 0), fore, If(al = CellHorizontalAlignment.Left, fl And Not TextFormatFlags.HorizontalCenter,
                                              If(al = CellHorizontalAlignment.Right, (fl And Not TextFormatFlags.HorizontalCenter) Or TextFormatFlags.Right, fl)))
                    Next
                Next
                g.ResetClip()
                If s.RowHeaderVisible Then
                    g.SetClip(New Rectangle(0, dr.Top, dr.Left, dr.Height))
                    For Each rw In rws
                        Dim rc As New Rectangle(0, rw(1), dr.Left, rw(2))
                        g.DrawRectangle(SystemPens.ControlDark, rc.X - 1, rc.Y - 1, rc.Width, rc.Height)
                        TextRenderer.DrawText(g, CStr(rw(0) + 1), Font, rc, fore, fl)
                    Next
                    g.ResetClip()
                End If
            End Using
        End Sub
        Private Shared Function Letters(c As Integer) As String
            Dim t = ""
            c += 1
            While c > 0
                t = ChrW(65 + (c - 1) Mod 26) & t : c = (c - 1) \ 26
            End While
            Return t
        End Function

        ' 0 nothing, 1 cell, 2 column header, 3 row header, 5 sheet tab (c is its index).
        Private Function Hit(p As Point, ByRef r As Integer, ByRef c As Integer) As Integer
            Dim s = ActiveSheet, dr = DataRect(s)
            r = -1 : c = -1
            If ShowTabs() AndAlso p.Y >= hs.Top AndAlso p.X < TabW() Then
                c = p.X \ Math.Max(1, TabW() \ Math.Max(1, Sheets.Count))
                Return If(c < Sheets.Count, 5, 0)
            End If
            For Each cl In Axis(hs.Value, s.nCols, AddressOf s.ColW, dr.Left, dr.Right)
                If p.X >= cl(1) AndAlso p.X < cl(1) + cl(2) Then c = cl(0)
            Next
            For Each rw In Axis(vs.Value, s.nRows, AddressOf s.RowH, dr.Top, dr.Bottom)
                If p.Y >= rw(1) AndAlso p.Y < rw(1) + rw(2) Then r = rw(0)
            Next
            If p.Y < dr.Top AndAlso c >= 0 Then r = p.Y \ RH : Return 2
            If p.X < dr.Left AndAlso r >= 0 Then Return 3
            If r < 0 OrElse c < 0 Then Return 0
            Dim sp = Span(s, r, c)
            r = sp.Top : c = sp.Left
            Return 1
        End Function

        Private Sub SetSel(s As SheetView, rc As Rectangle)
            Dim changed = Not s.HasSel OrElse s.Sel <> rc
            s.Sel = rc : s.HasSel = True : Invalidate()
            If changed Then RaiseEvent SelectionChanged(Me, New SelectionChangedEventArgs(New CellRange(rc.Y, rc.X, rc.Height, rc.Width)))
        End Sub
        Private Sub SetActive(r As Integer, c As Integer, extend As Boolean)
            Dim s = ActiveSheet
            s.ActR = r : s.ActC = c
            If Not extend Then anchor = New Point(c, r)
            SetSel(s, Rectangle.FromLTRB(Math.Min(anchor.X, c), Math.Min(anchor.Y, r), Math.Max(anchor.X, c) + 1, Math.Max(anchor.Y, r) + 1))
        End Sub
        Private Shared Function StepTo(i As Integer, d As Integer, n As Integer, size As Func(Of Integer, Integer)) As Integer
            Dim j = i, sg = Math.Sign(d)
            While d <> 0
                Dim k = j + sg
                While k >= 0 AndAlso k < n AndAlso size(k) = 0 : k += sg : End While
                If k < 0 OrElse k >= n Then Exit While
                j = k : d -= sg
            End While
            Return j
        End Function
        Private Sub MoveBy(dr As Integer, dc As Integer, extend As Boolean)
            Dim s = ActiveSheet
            If s.nRows = 0 OrElse s.nCols = 0 Then Return
            Dim r = StepTo(s.ActR, dr, s.nRows, AddressOf s.RowH), c = StepTo(s.ActC, dc, s.nCols, AddressOf s.ColW)
            SetActive(r, c, extend) : ShowCell(r, c)
        End Sub
        Private Sub ShowCell(r As Integer, c As Integer)
            Dim s = ActiveSheet, d = DataRect(s)
            If r < vs.Value Then vs.Value = r
            While vs.Value < r AndAlso vs.Value < vs.Maximum AndAlso Pos(vs.Value, r + 1, AddressOf s.RowH, d.Top, d.Bottom) > d.Bottom
                vs.Value += 1
            End While
            If c < hs.Value Then hs.Value = c
            While hs.Value < c AndAlso hs.Value < hs.Maximum AndAlso Pos(hs.Value, c + 1, AddressOf s.ColW, d.Left, d.Right) > d.Right
                hs.Value += 1
            End While
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            EndEdit(True) : Focus()
            Dim s = ActiveSheet, r, c As Integer, h = Hit(e.Location, r, c)
            Select Case h
                Case 5
                    ActiveSheetIndex = c
                Case 1
                    If Not (e.Button = MouseButtons.Right AndAlso s.HasSel AndAlso s.Sel.Contains(c, r)) Then
                        SetActive(r, c, e.Button = MouseButtons.Left AndAlso (ModifierKeys And Keys.Shift) <> 0)
                    End If
                    dragging = e.Button = MouseButtons.Left
                    If dragging AndAlso TypeOf s.Eff(r, c).CellType Is ButtonCellType Then downBtn = New Point(c, r) : Invalidate()
                    RaiseEvent CellClick(Me, New CellClickEventArgs(r, c, e.Button, False, False))
                Case 2
                    s.ActC = c : anchor = New Point(c, 0)
                    SetSel(s, New Rectangle(c, 0, 1, s.nRows))
                    RaiseEvent CellClick(Me, New CellClickEventArgs(r, c, e.Button, True, False))
                Case 3
                    s.ActR = r : anchor = New Point(0, r)
                    SetSel(s, New Rectangle(0, r, s.nCols, 1))
                    RaiseEvent CellClick(Me, New CellClickEventArgs(r, c, e.Button, False, True))
            End Select
        End Sub
        Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
            MyBase.OnMouseMove(e)
            Dim r, c As Integer
            If dragging AndAlso e.Button = MouseButtons.Left AndAlso downBtn.X < 0 AndAlso Hit(e.Location, r, c) = 1 Then SetActive(r, c, True)
        End Sub
        Protected Overrides Sub OnMouseUp(e As MouseEventArgs)
            MyBase.OnMouseUp(e)
            Dim s = ActiveSheet, r, c As Integer, h = Hit(e.Location, r, c), was = dragging
            dragging = False
            If downBtn.X >= 0 Then
                Dim p = downBtn
                downBtn = New Point(-1, -1) : Invalidate()
                If h = 1 AndAlso p = New Point(c, r) Then RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(r, c))
            ElseIf was AndAlso h = 1 AndAlso TypeOf s.Eff(r, c).CellType Is CheckBoxCellType AndAlso s.Editable(r, c) Then
                Dim v = s.GetValue(r, c)
                s.SetValue(r, c, Not ((TypeOf v Is Boolean AndAlso CBool(v)) OrElse (TypeOf v Is Double AndAlso CDbl(v) <> 0)))
                RaiseEvent ButtonClicked(Me, New EditorNotifyEventArgs(r, c))
            End If
        End Sub
        Protected Overrides Sub OnMouseDoubleClick(e As MouseEventArgs)
            MyBase.OnMouseDoubleClick(e)
            Dim r, c As Integer, h = Hit(e.Location, r, c)
            If h < 1 OrElse h > 3 Then Return
            RaiseEvent CellDoubleClick(Me, New CellClickEventArgs(r, c, e.Button, h = 2, h = 3))
            If h = 1 AndAlso e.Button = MouseButtons.Left AndAlso Not IsDisposed AndAlso Visible Then BeginEdit(Nothing)
        End Sub
        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            vs.Value = Math.Max(0, Math.Min(Math.Max(0, vs.Maximum - vs.LargeChange + 1), vs.Value - Math.Sign(e.Delta) * 3))
        End Sub

        Protected Overrides Function IsInputKey(keyData As Keys) As Boolean
            Select Case keyData And Keys.KeyCode
                Case Keys.Up, Keys.Down, Keys.Left, Keys.Right, Keys.Tab, Keys.Enter, Keys.PageUp, Keys.PageDown
                    Return True
            End Select
            Return MyBase.IsInputKey(keyData)
        End Function
        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            MyBase.OnKeyDown(e)
            Dim s = ActiveSheet, page = Math.Max(1, DataRect(s).Height \ RH)
            e.Handled = True
            Select Case e.KeyCode
                Case Keys.Up : MoveBy(-1, 0, e.Shift)
                Case Keys.Down : MoveBy(1, 0, e.Shift)
                Case Keys.Left : MoveBy(0, -1, e.Shift)
                Case Keys.Right : MoveBy(0, 1, e.Shift)
                Case Keys.PageUp : MoveBy(-page, 0, e.Shift)
                Case Keys.PageDown : MoveBy(page, 0, e.Shift)
                Case Keys.Tab : MoveBy(0, If(e.Shift, -1, 1), False)
                Case Keys.Enter : MoveBy(1, 0, False)
                Case Keys.F2 : BeginEdit(Nothing)
                Case Keys.Delete
                    Dim g = s.SelOrActive
                    For r = g.Top To Math.Min(g.Bottom, s.nRows) - 1
                        For c = g.Left To Math.Min(g.Right, s.nCols) - 1
                            If s.Editable(r, c) AndAlso s.GetText(r, c) <> "" Then s.SetText(r, c, "") : RaiseEvent Change(Me, New ChangeEventArgs(r, c))
                        Next
                    Next
                Case Keys.C : If e.Control Then s.ClipboardCopy() Else e.Handled = False
                Case Keys.V : If e.Control Then s.ClipboardPaste() Else e.Handled = False
                Case Else : e.Handled = False
            End Select
        End Sub
        Protected Overrides Sub OnKeyPress(e As KeyPressEventArgs)
            MyBase.OnKeyPress(e)
            If Not Char.IsControl(e.KeyChar) Then BeginEdit(e.KeyChar.ToString) : e.Handled = True
        End Sub

        ' In-place editing: a text box, or a drop-down list for combo box cells.
        Private Sub BeginEdit(typed As String)
            Dim s = ActiveSheet, r = s.ActR, c = s.ActC
            If r >= s.nRows OrElse c >= s.nCols OrElse Not s.Editable(r, c) Then Return
            Dim ct = s.Eff(r, c).CellType
            If TypeOf ct Is ButtonCellType OrElse TypeOf ct Is CheckBoxCellType Then Return
            ShowCell(r, c)
            Dim rc = Rectangle.Intersect(Bounds(s, Span(s, r, c)), DataRect(s))
            If rc.Width <= 2 OrElse rc.Height <= 2 Then Return
            edR = r : edC = c
            If TypeOf ct Is ComboBoxCellType Then
                cb.Items.Clear() : cb.Items.AddRange(If(DirectCast(ct, ComboBoxCellType).Items, {}))
                cb.SelectedIndex = cb.Items.IndexOf(s.GetText(r, c))
                cb.Bounds = rc : ed = cb
            Else
                Dim cur = EditText(s, r, c)
                tb.Text = If(typed Is Nothing, cur, If(EditModeReplace, typed, cur & typed))
                tb.Font = If(s.Eff(r, c).Font, Font)
                tb.Bounds = Rectangle.Inflate(rc, -2, -2) : ed = tb
                tb.SelectionStart = tb.Text.Length
            End If
            ed.Visible = True : ed.Focus()
            If ed Is cb Then cb.DroppedDown = True
        End Sub
        Private Shared Function EditText(s As SheetView, r As Integer, c As Integer) As String
            Dim ct = s.Eff(r, c).CellType
            Return If(ct Is Nothing, s.GetText(r, c), ct.EditText(s.GetValue(r, c)))
        End Function
        Private Sub EndEdit(commit As Boolean)
            If ed Is Nothing Then Return
            Dim e = ed, s = ActiveSheet
            ed = Nothing
            Dim t = If(e Is cb, CStr(cb.SelectedItem), tb.Text)
            e.Visible = False
            If commit AndAlso t IsNot Nothing AndAlso edR < s.nRows AndAlso edC < s.nCols AndAlso t <> EditText(s, edR, edC) Then
                s.SetText(edR, edC, t, True)
                RaiseEvent Change(Me, New ChangeEventArgs(edR, edC))
            End If
            Invalidate()
        End Sub
        Private Sub EdKey(sender As Object, e As KeyEventArgs)
            Dim mv = 0, mc = 0
            Select Case e.KeyCode
                Case Keys.Enter : mv = 1
                Case Keys.Tab : mc = If(e.Shift, -1, 1)
                Case Keys.Up : If sender Is tb Then mv = -1 Else Return
                Case Keys.Down : If sender Is tb Then mv = 1 Else Return
                Case Keys.Escape
                Case Else : Return
            End Select
            EndEdit(e.KeyCode <> Keys.Escape) : Focus()
            If mv <> 0 OrElse mc <> 0 Then MoveBy(mv, mc, False)
            e.Handled = True : e.SuppressKeyPress = True
        End Sub
    End Class
End Namespace

Namespace FarPoint.Excel
    ''' Excel files through ClosedXML; a path ending in .xls is read and written as xlsx content.
    Friend Module Book
        Private Function Local(p As String) As String
            Return If(IO.Path.DirectorySeparatorChar = "/"c, p.Replace("\"c, "/"c), p)
        End Function
        Friend Function Load(fileName As String) As XLWorkbook
            Using fs As New IO.FileStream(Local(fileName), IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.ReadWrite)
                Dim w As New XLWorkbook(fs)
                ' Formulas saved with their values then follow the cells they read, as in Spread.
                Try : w.RecalculateAllFormulas() : Catch : End Try
                Return w
            End Using
        End Function
        Friend Sub Save(sheets As List(Of SheetView), fileName As String, flags As ExcelSaveFlags)
            Dim out As New XLWorkbook, used As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each s In sheets
                Dim n = New String(If(s.SheetName, "Sheet").Select(Function(ch) If(":\/?*[]".Contains(ch), "_"c, ch)).ToArray)
                If n.Trim = "" Then n = "Sheet"
                n = Left(n, 31)
                Dim k = 1, b = n
                While used.Contains(n) : k += 1 : n = Left(b, 28) & "_" & k : End While
                used.Add(n)
                s.SaveTo(out, n, flags)
            Next
            For Each w In sheets.Where(Function(s) s.Loaded).Select(Function(s) s.wb).Distinct
                For Each dn In w.DefinedNames
                    Try
                        out.DefinedNames.Add(dn.Name, dn.RefersTo)
                    Catch
                    End Try
                Next
            Next
            Using fs As New IO.FileStream(Local(fileName), IO.FileMode.Create)
                Try
                    out.SaveAs(fs, New SaveOptions With {.EvaluateFormulasBeforeSaving = True})
                Catch
                    fs.SetLength(0) : out.SaveAs(fs)
                End Try
            End Using
        End Sub
    End Module
End Namespace

