Imports System.Data.OleDb

Partial Module Module1

    ''' <summary>
    ''' EXPAND, custom P&amp;L and variance workbooks: each I/INEG row that names only a TYPE is
    ''' expanded into one row per group (the field named in cell (0,2), ACCTGP0 when blank), then
    ''' the sheet is refreshed as RefreshRpt2 does.
    ''' </summary>
    Public Sub RefreshRpt3(ByVal ss As Object)
        ExpandRows(ss, False)
        RefreshRpt2(ss)
    End Sub

    ''' <summary>P&amp;L detailed by account: each I/INEG TYPE or group row is expanded into its accounts, then refreshed.</summary>
    Public Sub RefreshRpt4(ByVal ss As Object)
        ExpandRows(ss, True)
        RefreshRpt2(ss)
    End Sub

    Private Sub ExpandRows(ByVal ss As Object, ByVal ByAcct As Boolean)
        Dim sh = ss.ActiveSheet
        If sh.Cells(0, 2).Text = "" Then sh.Cells(0, 2).Text = "ACCTGP0"
        Dim Grp As String = sh.Cells(0, 2).Text
        Dim r As Integer = 4
        Using conn As New OleDbConnection(strConnection)
            conn.Open()
            ' RefreshRpt2 reads at most 500 rows.
            Do While r < Math.Min(CInt(sh.Rows.Count), 500)
                Dim code As String = sh.Cells(r, 0).Text, typ As String = sh.Cells(r, 3).Text, gv As String = sh.Cells(r, 2).Text
                Dim n As Integer = 1
                If (code = "I" Or code = "INEG") And sh.Cells(r, 1).Text = "" And Len(typ) <= 3 And (typ <> "" Or (ByAcct And gv <> "")) And (ByAcct Or gv = "") Then
                    ' OVE, OVH and XCT select as in RefreshRpt2: EMPLOY rows count as OVE.
                    Dim w As String = "CC like ?"
                    If typ = "OVE" Then
                        w &= " and (left(TYPE,3)='OVE' or ((left(TYPE,3)='OVH' or left(TYPE,3)='XCT') and Meth1='EMPLOY'))"
                    ElseIf typ <> "" Then
                        w &= " and left(TYPE," & Len(typ) & ")=?" & If(typ = "OVH" Or typ = "XCT", " and Meth1<>'EMPLOY'", "")
                    End If
                    If gv <> "" Then w &= " and [" & Grp & "]=?"
                    Dim cmd As New OleDbCommand("Select Distinct " & If(ByAcct, "ACCT, ACCTName", "[" & Grp & "], [" & Grp & "]") & " from NL" & VER & " where " & w & " order by 1", conn)
                    cmd.Parameters.AddWithValue("?", CStr(sh.Cells(r, 4).Text))
                    If typ <> "" And typ <> "OVE" Then cmd.Parameters.AddWithValue("?", typ)
                    If gv <> "" Then cmd.Parameters.AddWithValue("?", gv)
                    Dim items As New List(Of String())
                    Using rdr As OleDbDataReader = cmd.ExecuteReader()
                        While rdr.Read()
                            If Not IsDBNull(rdr(0)) Then items.Add({CStr(rdr(0)), CStr(rdr(0)) & If(ByAcct, " " & rdr(1), "")})
                        End While
                    End Using
                    If items.Count > 0 Then
                        n = items.Count
                        If n > 1 Then sh.AddRows(r + 1, n - 1)
                        For k = 0 To n - 1
                            If k > 0 Then sh.CopyRange(r, 0, r + k, 0, 1, sh.Columns.Count, False)
                            sh.Cells(r + k, If(ByAcct, 1, 2)).Text = items(k)(0)
                            If Not ByAcct Then sh.Cells(r + k, 3).Text = ""
                            sh.Cells(r + k, 7).Text = items(k)(1)
                        Next
                    End If
                End If
                r += n
            Loop
        End Using
    End Sub
End Module
