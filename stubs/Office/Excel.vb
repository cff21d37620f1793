' Stand-in for Microsoft.Office.Interop.Excel (Excel automation, ProgId "Excel.Application").
' Workbooks are read and written for real through ClosedXML (xlsx content, also under a .xls name).
' Excel itself is a host program this machine lacks: Run(macro) is a plain stand-in that does nothing
' (the macros live in the quabeRix add-in, not part of this project), and a visible Application hands
' each workbook it opens to the EXCEL.EXE stand-in (stubs/Office/EXCEL.EXE) found on the PATH.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Global.Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Public Property Visible As Boolean
        Public ReadOnly Property Workbooks As Workbooks

        Public Sub New()
            Workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        ' A defined name of the active (last opened) workbook, or an address on its first sheet.
        Public ReadOnly Property Range(Cell1 As Object) As Range
            Get
                If Workbooks.List.Count = 0 Then Throw New COMException("No workbook is open")
                Dim wb = Workbooks.List(Workbooks.List.Count - 1).Book
                Dim r As IXLRange = Nothing
                Try
                    r = wb.Range(CStr(Cell1))
                Catch
                End Try
                Try
                    If r Is Nothing Then r = wb.Worksheet(1).Range(CStr(Cell1))
                Catch
                End Try
                If r Is Nothing Then Throw New COMException("Range '" & CStr(Cell1) & "' not found")
                Return New Range(r, 0)
            End Get
        End Property

        Public Function Run(Macro As Object) As Object
            Return Nothing
        End Function

        Public Sub Quit()
            Do While Workbooks.List.Count > 0
                Workbooks.List(0).Close()
            Loop
        End Sub
    End Class

    Public Class Workbooks
        Friend App As Application
        Friend List As New List(Of Workbook)

        Friend Sub New(a As Application)
            App = a
        End Sub

        Public Function Open(Filename As String) As Workbook
            Dim p = Filename
            If Path.DirectorySeparatorChar = "/"c Then p = p.Replace("\", "/")
            Dim w As New Workbook With {.Owner = Me, .FilePath = p}
            Using f = File.OpenRead(p)
                f.CopyTo(w.Data)
            End Using
            w.Data.Position = 0
            w.Book = New XLWorkbook(w.Data)
            List.Add(w)
            If App.Visible Then Process.Start("EXCEL.EXE", """" & p & """")
            Return w
        End Function
    End Class

    Public Class Workbook
        Friend Owner As Workbooks
        Friend FilePath As String
        Friend Data As New MemoryStream
        Friend Book As XLWorkbook

        Public Sub Save()
            Book.Save()
            File.WriteAllBytes(FilePath, Data.ToArray())
        End Sub

        Public Sub Close()
            Book.Dispose()
            Owner.List.Remove(Me)
        End Sub
    End Class

    ' Kind: 0 cells, 1 rows, 2 columns (what Count counts).
    Public Class Range
        Private R As IXLRange, Kind As Integer

        Friend Sub New(rng As IXLRange, k As Integer)
            R = rng
            Kind = k
        End Sub

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(R, 1)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(R, 2)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(R, 0)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return If(Kind = 1, R.RowCount(), If(Kind = 2, R.ColumnCount(), R.RowCount() * R.ColumnCount()))
            End Get
        End Property

        ' Row and column are relative to the range's top-left cell and may lie outside it, as in Excel.
        Default Public Property Item(RowIndex As Object, ColumnIndex As Object) As Object
            Get
                Return New Range(Cell(RowIndex, ColumnIndex).AsRange(), 0)
            End Get
            Set(value As Object)
                SetCell(Cell(RowIndex, ColumnIndex), value)
            End Set
        End Property

        Public Property Value As Object
            Get
                Dim v = R.FirstCell().Value
                Select Case v.Type
                    Case XLDataType.Blank : Return Nothing
                    Case XLDataType.Boolean : Return v.GetBoolean()
                    Case XLDataType.Number : Return v.GetNumber()
                    Case XLDataType.Text : Return v.GetText()
                    Case XLDataType.DateTime : Return v.GetDateTime()
                    Case XLDataType.TimeSpan : Return v.GetTimeSpan()
                    Case Else : Return v.ToString()
                End Select
            End Get
            Set(value As Object)
                For Each c In R.Cells(False)
                    SetCell(c, value)
                Next
            End Set
        End Property

        Private Function Cell(r1 As Object, c1 As Object) As IXLCell
            Dim a = R.RangeAddress.FirstAddress
            Return R.Worksheet.Cell(a.RowNumber + CInt(r1) - 1, a.ColumnNumber + CInt(c1) - 1)
        End Function

        Private Shared Sub SetCell(c As IXLCell, value As Object)
            If value Is Nothing OrElse TypeOf value Is String AndAlso CStr(value) = "" Then
                c.Clear(XLClearOptions.Contents)
            Else
                c.Value = XLCellValue.FromObject(value, Globalization.CultureInfo.CurrentCulture)
            End If
        End Sub
    End Class

End Namespace
