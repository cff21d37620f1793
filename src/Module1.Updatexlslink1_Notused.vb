' Copies values from the NL named range of an Excel workbook into the NL table of an OleDb
' database, one UPDATE per qualifying cell. The workbook path is built from Main.ProPath, the
' Custom folder, Main.Dbsource without its .mdb suffix, and Main.File1. Flagged rows drive the
' loop, header row 1 supplies the column names, and each outcome is written back into the sheet
' before the workbook is saved. Once the Try is entered, the Finally block closes Excel and
' releases its COM objects.
Imports System.Data.OleDb
Imports System.Drawing.Imaging
Imports System.Math
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms.DataVisualization.Charting
Imports FarPoint.Excel
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.CellType
Imports FarPoint.Win.Spread.ColumnHeaderAutoTextIndex
Imports FarPoint.Win.Spread.Model
Imports FarPoint.Win.Spread.RowHeaderAutoTextIndex
Imports FindAndReplace
Imports Microsoft.Office.Interop

Partial Module Module1

    '04-17-2021 - Also found this in /forms/DPrint.vb
    '$$ Sub Updatexlslink1_Notused when compiled and ran produced java script error in microsoft word, word quit working
    Public Sub Updatexlslink1_Notused()
        Cursor.Current = Cursors.WaitCursor
        Excelapp = New Microsoft.Office.Interop.Excel.Application
        Excelbook = Excelapp.Workbooks.Open(Main.ProPath & "\Custom\" & Replace(Main.Dbsource, ".mdb", "") & "\" & Main.File1)
        ' Counts are of the named range NL, not the whole sheet, and the Cells indexes below are
        ' relative to that range's top-left cell.
        Dim Lastrow = Excelapp.Range("NL").Rows.Count
        Dim Lastcolumn = Excelapp.Range("NL").Columns.Count

        Try
        Using Connection As New OleDbConnection(Main.strConnection)
            Connection.Open()
            Dim Command As OleDbCommand = New OleDbCommand
            Command.Connection = Connection
            ' Holds table NL's column names, matched case-insensitively, so header text can be
            ' checked before it is placed inside the SQL string.
            Dim NlColumns As New System.Collections.Generic.HashSet(Of String)(StringComparer.OrdinalIgnoreCase)
            For Each SchemaRow As System.Data.DataRow In Connection.GetOleDbSchemaTable(OleDbSchemaGuid.Columns, New Object() {Nothing, Nothing, "NL", Nothing}).Rows
                NlColumns.Add(SchemaRow("COLUMN_NAME").ToString)
            Next
            'torriRen error handling
            If Main.Dbsource = Nothing Then
                MsgBox("Row 2 Connection Data needed To Export data To torriRen")
                Exit Sub
            End If

            ' Data starts at range row 6, and the loop stops one row short of the range's last
            ' row.
            For i = 6 To Lastrow - 1
                Dim AccountRange As Microsoft.Office.Interop.Excel.Range = Excelapp.Range("NL").Cells(i, 6)
                ' Column 6 flags a row with E. When Vartext is ENEG, every row with a non-empty
                ' flag qualifies.
                If AccountRange.Value IsNot Nothing AndAlso AccountRange.Value.ToString <> "" AndAlso (AccountRange.Value.ToString = "E" Or Vartext = "ENEG") Then
                    Dim AcctValue As String = Convert.ToString(CType(Excelapp.Range("NL").Cells(i, 2), Microsoft.Office.Interop.Excel.Range).Value)
                    Dim CcValue As String = Convert.ToString(CType(Excelapp.Range("NL").Cells(i, 5), Microsoft.Office.Interop.Excel.Range).Value)
                    ' In VB, comparing a String to Nothing is also true for an empty string, so
                    ' blank cells are rejected as well as the ______ placeholder.
                    If AcctValue = Nothing Or CcValue = Nothing Or CcValue = "______" Then
                        MsgBox("Invalid ACCT/CC combination")
                    Else
                        ' Value columns start at range column 9 (h + 8).
                        For h = 1 To Lastcolumn - 8
                            'Note the h value is 1 less than used in format or it does not seem to work
                            Dim FieldName As String = Convert.ToString(CType(Excelapp.Range("NL").Cells(1, h + 8), Microsoft.Office.Interop.Excel.Range).Value)
                            If Not (FieldName = Nothing Or FieldName = "CCName" Or FieldName = "ACCTName") Then
                                ' Skips forecast columns for periods already closed. The two
                                ' characters after the first underscore are read as a number: with
                                ' Main.Period 4, CYFCT_03 gives 3 < 5 and is skipped, while
                                ' CYFCT_07 is written.
                                If Not (Left(FieldName, 6) = "CYFCT_" AndAlso (Int(Mid(FieldName, InStr(1, FieldName, "_", CompareMethod.Binary) + 1, 2)) < Main.Period + 1)) Then

                                    Dim FieldValue As String = CType(Excelapp.Range("NL").Cells(i, h + 8), Microsoft.Office.Interop.Excel.Range).Value.ToString
                                    ' Because the field name is concatenated into the SQL text,
                                    ' only names found in the table schema are allowed, and an
                                    ' unknown header aborts the whole run.
                                    If Not NlColumns.Contains(FieldName) Then
                                        Throw New ArgumentException("Unknown NL column: " & FieldName)
                                    End If
                                    ' In ENEG mode the sign is flipped, and the unary minus first
                                    ' converts the cell text to a number.
                                    If Vartext = "ENEG" Then
                                        Command.CommandText = "Update NL Set [" & FieldName & "] = ? where ACCT = ? and CC = ?"
                                        ' OleDb binds ? markers by position, so parameters must be
                                        ' added in marker order; their names are not used for
                                        ' matching.
                                        Command.Parameters.Clear()
                                        Command.Parameters.AddWithValue("@Value", -FieldValue)
                                        Command.Parameters.AddWithValue("@ACCT", AcctValue)
                                        Command.Parameters.AddWithValue("@CC", CcValue)
                                        Command.ExecuteNonQuery()
                                    Else
                                        Command.CommandText = "Update NL Set [" & FieldName & "] = ? where ACCT = ? and CC = ?"
                                        Command.Parameters.Clear()
                                        Command.Parameters.AddWithValue("@Value", FieldValue)
                                        Command.Parameters.AddWithValue("@ACCT", AcctValue)
                                        Command.Parameters.AddWithValue("@CC", CcValue)
                                        Command.ExecuteNonQuery()
                                    End If
                                    ' The status count comes from running the same UPDATE once
                                    ' more with the same parameters.
                                    Dim myrows As Integer = Command.ExecuteNonQuery()
                                    ' Column 7 is rewritten for every field, so it ends up holding
                                    ' the outcome of the row's last written field, with a
                                    ' timestamp.
                                    If myrows = 0 Then
                                        Excelapp.Range("NL").Cells(i, 7) = "Fail" & Now
                                    Else
                                        Excelapp.Range("NL").Cells(i, 7) = "Updated" & Now
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next

            Connection.Close()
        End Using

        'FYI - Needed to Save the Workbook close application and kill process
        Excelbook.Save()
        Finally
        ' Save runs only when the loop finishes without error, but this cleanup runs either way
        ' and drops the COM references to the Excel instance.
        Excelbook.Close()
        Excelapp.Application.Quit()

        releaseObject(Excelapp)
        releaseObject(Excelbook)

        Cursor.Current = Cursors.Default
        End Try
        ' Reached only on a normal finish. The early exit and any exception skip it.
        MsgBox("Data updated from linked spreadsheet")


    End Sub

End Module
