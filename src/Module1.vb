Imports FarPoint.Win
Imports System.Linq
Imports System.Data
Imports System.Data.OleDb
Imports System.Collections.Generic
Imports System.IO
Imports Microsoft.Office.Interop

Partial Module Module1
    Dim strSql As String
    Dim SQL As String
    Dim Vartext As String
    Dim Vartext1 As String
    Dim i As Integer
    Dim x As Integer
    ''' <summary>
    ''' Excel objects are module-level so OpenExcelss can pass both to releaseObject after quitting.
    ''' </summary>
    Dim Excelapp As Microsoft.Office.Interop.Excel.Application
    Dim Excelbook As Microsoft.Office.Interop.Excel.Workbook
    Dim Rowcnt As Integer
    Dim dbct As New FarPoint.Win.Spread.CellType.NumberCellType
    Dim dbct2 As New FarPoint.Win.Spread.CellType.NumberCellType
    Dim pctcell As New FarPoint.Win.Spread.CellType.PercentCellType
    Dim txtcell As New FarPoint.Win.Spread.CellType.TextCellType
    Dim btn As New FarPoint.Win.Spread.CellType.ButtonCellType
    Dim bord As New FarPoint.Win.LineBorder(System.Drawing.Color.Black, 1, False, False, True, False)
    Dim bordtopbottom As New FarPoint.Win.LineBorder(System.Drawing.Color.Black, 1, False, True, False, True)
    Public Sub Updatexlslink(ByVal zNL As Object)
        Cursor.Current = Cursors.WaitCursor
        ' A failing statement is skipped and the next one runs, so one bad cell or update does not
        ' stop the loop, and the closing message appears in every case.
        On Error Resume Next
        Dim Buf1 As String
        Dim Val1 As Double
        Dim acct As String
        Dim cc As String
        Using objConnection As New OleDbConnection(strConnection)
            objConnection.Open()

            Dim nlColumns As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            ' The restriction array is catalog, schema, table, column, so only the columns of NL
            ' are returned. The set ignores case, so a header "jan" still matches a column "JAN".
            Dim nlSchema As DataTable = objConnection.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "NL", Nothing})
            For Each colRow As DataRow In nlSchema.Rows
                nlColumns.Add(CStr(colRow("COLUMN_NAME")))
            Next

            Dim cmd As New OleDbCommand
            cmd.Connection = objConnection
            ' HDR=YES makes the first row of the range supply field names, which GetName(i) later
            ' returns as candidate NL column names.
            Dim ConnStr As String = "PROVIDER=Microsoft.ACE.OLEDB.12.0;" & _
                                  "DATA SOURCE=" & ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "") & "\" & File1 & ";" & _
                                  "Extended Properties='Excel 12.0 Xml;HDR=YES';"


            Using objConnection2 As New OleDbConnection(ConnStr)
                objConnection2.Open()
                ' zNL is joined into the query as is, so it must name a sheet or range the
                ' provider accepts, such as "[Sheet1$]" or a defined name.
                SQL = "Select * from " & zNL & ""
                Dim cmd5 = New OleDbCommand(SQL, objConnection2)
                Dim cmdtest = New OleDbCommand
                cmdtest.Connection = objConnection2


                Dim sqlReader5 As OleDbDataReader = cmd5.ExecuteReader()

                Do While sqlReader5.Read()
                    'Init the temp tables
                    If IsDBNull(sqlReader5.Item(5)) = False Then

                        ' Field 5 selects the row type: only "E" and "ENEG" rows are written,
                        ' field 1 gives the ACCT key and field 4 gives the CC key.
                        If sqlReader5.Item(5) = "ENEG" Or sqlReader5.Item(5) = "E" Then
                            acct = sqlReader5.Item(1)
                            cc = sqlReader5.Item(4)

                            ' Value columns start at field 8. Headers the provider invents for
                            ' blank header cells look like "F12" and are skipped. Any header
                            ' starting with F and ending in a digit is skipped too, so "FEB1" is
                            ' skipped and "Jan" is kept.
                            For i = 8 To sqlReader5.FieldCount - 1
                                If Not (Left(sqlReader5.GetName(i), 1) = "F" And IsNumeric(Right(sqlReader5.GetName(i), 1))) Then
                                    Buf1 = sqlReader5.GetName(i)
                                    ' Val1 keeps its previous value when the cell is null, but the
                                    ' check below skips null cells, so that stale value is never
                                    ' written.
                                    If Not IsDBNull(sqlReader5.Item(i)) Then Val1 = sqlReader5.Item(i)
                                    ' The column name is placed in brackets inside the SQL text,
                                    ' so only names found in NL's schema reach the statement.
                                    If Not nlColumns.Contains(Buf1) OrElse IsDBNull(sqlReader5.Item(i)) Then
                                        ' Header does not name a column of NL, or the cell is blank
                                    ElseIf sqlReader5.Item(5) = "ENEG" Then
                                        ' OleDb parameters bind by position, so they must be added
                                        ' in the order of the question marks: value, then acct,
                                        ' then cc.
                                        cmd.CommandText = "Update NL Set [" & Buf1 & "] = ? where ACCT=? and CC = ?"
                                        cmd.Parameters.Clear()
                                        ' ENEG rows store the negated value: a cell holding 150 is
                                        ' written as -150.
                                        cmd.Parameters.AddWithValue("@val", -Val1)
                                        cmd.Parameters.AddWithValue("@acct", acct)
                                        cmd.Parameters.AddWithValue("@cc", cc)
                                        cmd.ExecuteNonQuery()
                                    Else
                                        cmd.CommandText = "Update NL Set [" & Buf1 & "] = ? where ACCT=? and CC = ?"
                                        cmd.Parameters.Clear()
                                        cmd.Parameters.AddWithValue("@val", Val1)
                                        cmd.Parameters.AddWithValue("@acct", acct)
                                        cmd.Parameters.AddWithValue("@cc", cc)
                                        cmd.ExecuteNonQuery()
                                    End If
                                End If
                            Next i
                            ' This runs once for each E or ENEG row, even if no value column
                            ' matched. The timestamp goes into the SQL as text in the current
                            ' culture's date format.
                            cmd.CommandText = "Update NL Set LinkFile = ?, LinkUpdated = '" & Date.Now & "'  where ACCT=? and CC = ?"
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@file", File1)
                            cmd.Parameters.AddWithValue("@acct", acct)
                            cmd.Parameters.AddWithValue("@cc", cc)
                            cmd.ExecuteNonQuery()

                        End If
                    End If

                Loop
                sqlReader5.Close()

            End Using
            objConnection.Close()

        End Using
        Cursor.Current = Cursors.Default
        MsgBox("Data updated from linked spreadsheet")
    End Sub
    ''' <summary>
    ''' Writes Period, ProPath and Dbsource through the ACE provider, then opens the workbook in
    ''' Excel.
    ''' </summary>
    Public Sub OpenExcelss2(ByVal zNL As Object)
        Dim ConnStr As String = "PROVIDER=Microsoft.ACE.OLEDB.12.0;" & _
                                     "DATA SOURCE=" & ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "") & "\" & File1 & ";" & _
                                     "Extended Properties='Excel 12.0 Xml;HDR=YES';"


        Using objConnection As New OleDbConnection(ConnStr)
            objConnection.Open()

            Dim cmd As New OleDbCommand
            cmd.Connection = objConnection
            ' Import, ACCT and ACCTGP0 are header names in the zNL range. Only rows whose Export
            ' column holds 'ENEG-E' change, and if none match nothing is written.
            cmd.CommandText = "Update " & zNL & " Set Import = ?, ACCT = ?, ACCTGP0 = ? where Export = 'ENEG-E'"
            cmd.Parameters.AddWithValue("@import", Period)
            cmd.Parameters.AddWithValue("@acct", ProPath)
            cmd.Parameters.AddWithValue("@acctgp0", Dbsource)
            cmd.ExecuteNonQuery()


            objConnection.Close()

        End Using

        ' The path is wrapped in quotes so spaces survive as one argument. Excel starts only after
        ' the Using block has disposed the connection.
        System.Diagnostics.Process.Start("EXCEL.EXE", """" & ProPath + "\Custom\" + Replace(Dbsource, ".mdb", "") + "\" + File1 + """")
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Fills parameter cells in the open workbook through COM, optionally runs a macro, saves,
    ''' closes and releases Excel, then reopens the file in a new Excel process.
    ''' </summary>
    Public Sub OpenExcelss()
        On Error Resume Next
        Cursor.Current = Cursors.WaitCursor
        Excelapp = New Microsoft.Office.Interop.Excel.Application
        Excelbook = Excelapp.Workbooks.Open(ProPath + "\Custom\" + Replace(Dbsource, ".mdb", "") + "\" + File1)
        ' The quabeRix add-in is opened so that a macro named in Action1 can be found by Run.
        Excelapp.Workbooks.Open(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\Microsoft\Addins\quabeRix.xla")
        Rowcnt = Excelapp.Range("NL").Rows.Count
        ' Cells are relative to each named range's top-left cell. Row 3, columns 2 and 3 of NL are
        ' cleared, and row 2, columns 1 to 3 of each range get Period, ProPath and Dbsource.
        Excelapp.Range("NL").Cells(3, 2) = ""
        Excelapp.Range("NL").Cells(3, 3) = ""
        Excelapp.Range("NL").Cells(2, 1) = Period
        Excelapp.Range("NL").Cells(2, 2) = ProPath
        Excelapp.Range("NL").Cells(2, 3) = Dbsource
        Excelapp.Range("NL1").Cells(2, 1) = Period
        Excelapp.Range("NL1").Cells(2, 2) = ProPath
        Excelapp.Range("NL1").Cells(2, 3) = Dbsource
        Excelapp.Range("_NL1").Cells(2, 1) = Period
        Excelapp.Range("_NL1").Cells(2, 2) = ProPath
        Excelapp.Range("_NL1").Cells(2, 3) = Dbsource
        Excelapp.Range("NL2").Cells(2, 1) = Period
        Excelapp.Range("NL2").Cells(2, 2) = ProPath
        Excelapp.Range("NL2").Cells(2, 3) = Dbsource
        Excelapp.Range("_NL2").Cells(2, 1) = Period
        Excelapp.Range("_NL2").Cells(2, 2) = ProPath
        Excelapp.Range("_NL2").Cells(2, 3) = Dbsource
        Excelapp.Range("NL3").Cells(2, 1) = Period
        Excelapp.Range("NL3").Cells(2, 2) = ProPath
        Excelapp.Range("NL3").Cells(2, 3) = Dbsource
        Excelapp.Range("_NL3").Cells(2, 1) = Period
        Excelapp.Range("_NL3").Cells(2, 2) = ProPath
        Excelapp.Range("_NL3").Cells(2, 3) = Dbsource
        Excelapp.Range("NL4").Cells(2, 1) = Period
        Excelapp.Range("NL4").Cells(2, 2) = ProPath
        Excelapp.Range("NL4").Cells(2, 3) = Dbsource
        Excelapp.Range("_NL4").Cells(2, 1) = Period
        Excelapp.Range("_NL4").Cells(2, 2) = ProPath
        Excelapp.Range("_NL4").Cells(2, 3) = Dbsource
        Excelapp.Range("NL5").Cells(2, 1) = Period
        Excelapp.Range("NL5").Cells(2, 2) = ProPath
        Excelapp.Range("NL5").Cells(2, 3) = Dbsource
        Excelapp.Range("_NL5").Cells(2, 1) = Period
        Excelapp.Range("_NL5").Cells(2, 2) = ProPath
        Excelapp.Range("_NL5").Cells(2, 3) = Dbsource
        Excelapp.Range("NL6").Cells(2, 1) = Period
        Excelapp.Range("NL6").Cells(2, 2) = ProPath
        Excelapp.Range("NL6").Cells(2, 3) = Dbsource
        Excelapp.Range("_NL6").Cells(2, 1) = Period
        Excelapp.Range("_NL6").Cells(2, 2) = ProPath
        Excelapp.Range("_NL6").Cells(2, 3) = Dbsource
        ' From 7 to 10, only the underscore-prefixed ranges are written.
        Excelapp.Range("_NL7").Cells(2, 1) = Period
        Excelapp.Range("_NL7").Cells(2, 2) = ProPath
        Excelapp.Range("_NL7").Cells(2, 3) = Dbsource
        Excelapp.Range("_NL8").Cells(2, 1) = Period
        Excelapp.Range("_NL8").Cells(2, 2) = ProPath
        Excelapp.Range("_NL8").Cells(2, 3) = Dbsource
        Excelapp.Range("_NL9").Cells(2, 1) = Period
        Excelapp.Range("_NL9").Cells(2, 2) = ProPath
        Excelapp.Range("_NL9").Cells(2, 3) = Dbsource
        Excelapp.Range("_NL10").Cells(2, 1) = Period
        Excelapp.Range("_NL10").Cells(2, 2) = ProPath
        Excelapp.Range("_NL10").Cells(2, 3) = Dbsource
        ' The macro runs after the parameters are written, so it sees them. "No" and
        ' "CustomCashflow" mean no macro runs. Appending "" turns Action1 into a string for Run.
        If Action1 <> "No" And Action1 <> "CustomCashflow" Then
            Excelapp.Run(Action1 & "")

        End If


        ' Saving before Quit keeps the written cells and any macro output for the reopen below.
        Excelbook.Save()
        Excelbook.Close()
        Excelapp.Application.Quit()

        releaseObject(Excelapp)
        releaseObject(Excelbook)


        System.Diagnostics.Process.Start("EXCEL.EXE", """" & ProPath & "\Custom\" & Replace(Dbsource, ".mdb", "") & "\" & File1 & """")
        Cursor.Current = Cursors.Default
    End Sub
    ''' <summary>
    ''' Releases a COM object so the Excel process can end. Any release error is ignored, and
    ''' GC.Collect in Finally runs whether or not the release succeeded.
    ''' </summary>
    Public Sub releaseObject(ByVal obj As Object)

        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try

    End Sub


End Module
