' Stand-in for FarPoint Spread for Windows Forms: the cell types, borders, enums and Excel flags
' the program uses. Each cell type turns a stored value into the text shown and back.
Imports System.Globalization
Imports ClosedXML.Excel

Namespace FarPoint.Win
    Public Class LineBorder
        Friend ReadOnly Color As Color, Width As Integer, L, T, R, B As Boolean
        Public Sub New(color As Color, thickness As Integer, left As Boolean, top As Boolean, right As Boolean, bottom As Boolean)
            Me.Color = color : Width = Math.Max(1, thickness) : L = left : T = top : R = right : B = bottom
        End Sub
        Friend Sub Draw(g As Graphics, rc As Rectangle)
            Using p As New Pen(Color, Width)
                If L Then g.DrawLine(p, rc.Left, rc.Top, rc.Left, rc.Bottom - 1)
                If T Then g.DrawLine(p, rc.Left, rc.Top, rc.Right - 1, rc.Top)
                If R Then g.DrawLine(p, rc.Right - 1, rc.Top, rc.Right - 1, rc.Bottom - 1)
                If B Then g.DrawLine(p, rc.Left, rc.Bottom - 1, rc.Right - 1, rc.Bottom - 1)
            End Using
        End Sub
    End Class
End Namespace

Namespace FarPoint.Win.Spread
    Public Enum CellHorizontalAlignment
        General
        Left
        Center
        Right
    End Enum
    Public Enum HeaderAutoText
        Blank
        Numbers
        Letters
    End Enum
    Public Enum TabStripPolicy
        AsNeeded
        Always
        Never
    End Enum
    Public Enum GridLines
        None
        Both
    End Enum
End Namespace

Namespace FarPoint.Win.Spread.Model
    Public Enum ReferenceStyle
        A1
        R1C1
    End Enum
    Public Class CellRange
        Public ReadOnly Row, Column, RowCount, ColumnCount As Integer
        ''' <summary>
        ''' Friend here, whereas FarPoint's CellRange has a public constructor taking row, column,
        ''' row count and column count, so only code in this stub's assembly can build one.
        ''' </summary>
        Friend Sub New(r As Integer, c As Integer, rc As Integer, cc As Integer)
            Row = r : Column = c : RowCount = rc : ColumnCount = cc
        End Sub
    End Class
End Namespace

Namespace FarPoint.Excel
    <Flags> Public Enum ExcelSaveFlags
        NoFlagsSet = 0
        NoFormulas = 2
        SaveCustomColumnHeaders = 4
        UseOOXMLFormat = 16
        SaveAsViewed = 128
    End Enum
    ''' <summary>
    ''' Only NoFlagsSet is defined, whereas FarPoint's ExcelOpenFlags offers further options for
    ''' opening a workbook.
    ''' </summary>
    Public Enum ExcelOpenFlags
        NoFlagsSet = 0
    End Enum
End Namespace

Namespace FarPoint.Win.Spread.CellType
    ''' Common base: Format gives the text shown for a value, Parse the value for a typed text.
    Public MustInherit Class BaseCellType
        Friend Overridable Function Format(v As Object) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is Double Then Return CDbl(v).ToString(CultureInfo.CurrentCulture)
            Return CStr(v)
        End Function
        Friend Overridable Function Parse(t As String, user As Boolean) As XLCellValue
            If t = "" Then Return Blank.Value
            Return t
        End Function
        Friend Overridable Function EditText(v As Object) As String
            Return Format(v)
        End Function
        Friend Overridable ReadOnly Property RightAligned As Boolean
            Get
                Return False
            End Get
        End Property
        Friend Shared Function Num(t As String, ByRef d As Double) As Boolean
            ' NaN and Infinity (a division by zero shown as text) stay text, as a worksheet cannot hold them.
            Return (Double.TryParse(t, NumberStyles.Number, CultureInfo.CurrentCulture, d) OrElse
                   Double.TryParse(t, NumberStyles.Float Or NumberStyles.AllowThousands, CultureInfo.InvariantCulture, d)) AndAlso Not (Double.IsNaN(d) OrElse Double.IsInfinity(d))
        End Function
    End Class

    Public Class TextCellType
        Inherits BaseCellType
    End Class

    Public Class NumberCellType
        Inherits BaseCellType
        Public Property DecimalPlaces As Integer = 2
        Public Property ShowSeparator As Boolean
        Public Property MinimumValue As Double = -99999999999999.0
        Public Property MaximumValue As Double = 99999999999999.0
        Friend Overrides Function Format(v As Object) As String
            If TypeOf v Is Double Then Return CDbl(v).ToString(If(ShowSeparator, "N", "F") & DecimalPlaces, CultureInfo.CurrentCulture)
            Return MyBase.Format(v)
        End Function
        Friend Overrides Function Parse(t As String, user As Boolean) As XLCellValue
            Dim d As Double
            If Not Num(t.Trim, d) Then Return MyBase.Parse(t, user)
            Return Math.Min(MaximumValue, Math.Max(MinimumValue, d))
        End Function
        Friend Overrides Function EditText(v As Object) As String
            Return MyBase.Format(v)
        End Function
        Friend Overrides ReadOnly Property RightAligned As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class PercentCellType
        Inherits NumberCellType
        Public Sub New()
            DecimalPlaces = 0
        End Sub
        Friend Overrides Function Format(v As Object) As String
            If TypeOf v Is Double Then Return (CDbl(v) * 100).ToString("N" & DecimalPlaces, CultureInfo.CurrentCulture) & "%"
            Return MyBase.Format(v)
        End Function
        ' "75%" is 0.75; a plain number set by code is the fraction itself, typed by the user a percentage.
        Friend Overrides Function Parse(t As String, user As Boolean) As XLCellValue
            Dim s = t.Trim, d As Double
            Dim pc = s.EndsWith("%")
            If Not Num(s.TrimEnd("%"c), d) Then Return MyBase.Parse(s, user)
            Return If(pc OrElse user, d / 100, d)
        End Function
        Friend Overrides Function EditText(v As Object) As String
            Return Format(v)
        End Function
    End Class

    Public Class CheckBoxCellType
        Inherits BaseCellType
        Friend Overrides Function Parse(t As String, user As Boolean) As XLCellValue
            Dim d As Double
            If t = "" Then Return Blank.Value
            If Num(t, d) Then Return d <> 0
            Return String.Equals(t.Trim, "True", StringComparison.OrdinalIgnoreCase)
        End Function
        Friend Overrides Function Format(v As Object) As String
            If v Is Nothing Then Return ""
            If TypeOf v Is Double Then Return CStr(CDbl(v) <> 0)
            Return If(TypeOf v Is Boolean, CStr(v), MyBase.Format(v))
        End Function
    End Class

    Public Class ButtonCellType
        Inherits BaseCellType
        Public Property Text As String = ""
        Public Property TextDown As String = ""
        Public Property ButtonColor As Color = SystemColors.Control
        Public Property DarkColor As Color = SystemColors.ControlDark
        Public Property LightColor As Color = SystemColors.ControlLightLight
        Public Property TwoState As Boolean
        Public Property ShadowSize As Integer = 1
        Friend Sub Draw(g As Graphics, rc As Rectangle, down As Boolean, font As Font)
            Dim r = Rectangle.Inflate(rc, -1, -1)
            Using b As New SolidBrush(ButtonColor) : g.FillRectangle(b, r) : End Using
            Dim sz = Math.Max(1, ShadowSize)
            Using lt As New Pen(If(down, DarkColor, LightColor), sz), dk As New Pen(If(down, LightColor, DarkColor), sz)
                g.DrawLine(lt, r.Left, r.Top, r.Right - 1, r.Top) : g.DrawLine(lt, r.Left, r.Top, r.Left, r.Bottom - 1)
                g.DrawLine(dk, r.Left, r.Bottom - 1, r.Right - 1, r.Bottom - 1) : g.DrawLine(dk, r.Right - 1, r.Top, r.Right - 1, r.Bottom - 1)
            End Using
            TextRenderer.DrawText(g, If(down AndAlso TextDown <> "", TextDown, Text), font, r, Color.Black,
                                  TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
        End Sub
    End Class

    Public Class ComboBoxCellType
        Inherits BaseCellType
        Public Property Items As String() = {}
        Public Sub Clear()
            Items = {}
        End Sub
    End Class
End Namespace
