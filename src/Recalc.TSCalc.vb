Imports System.Data.OleDb

Partial Module Recalc

    ''' <summary>
    ''' Recalculates the summary balance-sheet rows of CCTemp in NL{VER} for timeslot nTS: 1PLCY (EPC)
    ''' holds the cumulative P&amp;L of the year; in forecast and budget months EPB rows take the year-end
    ''' P&amp;L b/f and c/y of bfTS, and share capital, reserves and bank rows kept by ENTER carry their last
    ''' balance forward; 1CASH then takes the balance of all other B and E rows.
    ''' </summary>
    Public Sub TSCalc(ByVal nTS As String, ByVal bfTS As String)
        Dim PLTypes As String = "left(TYPE,3)='INC' or left(TYPE,3)='COS' or left(TYPE,2)='OV' or left(TYPE,3)='XCT' or left(TYPE,3)='DEP' or left(TYPE,3)='INT' or left(TYPE,3)='TAX' or left(TYPE,3)='DIV'"
        Dim First As Integer = If(nTS = "CYFCT", CInt(Period) + 1, 1)
        Using conn As New OleDbConnection(strConnection)
            conn.Open()
            Dim v() As Double = TSSums(conn, nTS, PLTypes)
            For i = 2 To 12
                v(i) += v(i - 1)
            Next
            TSSet(conn, nTS, v, 1, "ACCT='1PLCY'")

            ' The P&L b/f of a forecast or budget year is last year's b/f plus last year's profit.
            If nTS <> bfTS And Right(nTS, 3) <> "ACT" And First <= 12 Then
                Dim cmd As New OleDbCommand("UPDATE NL" & VER & " SET " & TSList(nTS, First, "=" & bfTS & "_12") & " WHERE TYPE='EPB' and CC=?", conn)
                cmd.Parameters.AddWithValue("?", If(CCTemp, ""))
                cmd.ExecuteNonQuery()
                Dim src As String = If(First = 1, bfTS & "_12", nTS & "_" & (First - 1))
                cmd.CommandText = "UPDATE NL" & VER & " SET " & TSList(nTS, First, "=" & src) & " WHERE (left(TYPE,3)='ESH' or left(TYPE,3)='ERE' or (left(TYPE,3)='BCA' and ACCT<>'1CASH')) and Meth1='ENTER' and CC=?"
                cmd.ExecuteNonQuery()
                cmd.CommandText = "Select Sum(" & bfTS & "_12) from NL" & VER & " WHERE ACCT='1PLCY' and CC=?"
                Dim cy As Object = cmd.ExecuteScalar()
                cmd.CommandText = "Select Min(ACCT) from NL" & VER & " WHERE TYPE='EPB' and CC=?"
                Dim epb As Object = cmd.ExecuteScalar()
                If Not IsDBNull(cy) And Not IsDBNull(epb) Then
                    cmd.CommandText = "UPDATE NL" & VER & " SET " & TSList(nTS, First, "=" & nTS & "_#+?") & " WHERE ACCT=? and CC=?"
                    cmd.Parameters.Clear()
                    For i = First To 12
                        cmd.Parameters.AddWithValue("?", CDbl(cy))
                    Next
                    cmd.Parameters.AddWithValue("?", epb)
                    cmd.Parameters.AddWithValue("?", If(CCTemp, ""))
                    cmd.ExecuteNonQuery()
                End If
            End If

            v = TSSums(conn, nTS, "(left(TYPE,1)='B' or left(TYPE,1)='E') and ACCT<>'1CASH'")
            For i = 1 To 12
                v(i) = -v(i)
            Next
            TSSet(conn, nTS, v, 1, "ACCT='1CASH'")
        End Using
    End Sub

    ' Month sums of nTS over the rows of CCTemp that meet Crit; index 1 to 12.
    Private Function TSSums(conn As OleDbConnection, nTS As String, Crit As String) As Double()
        Dim v(12) As Double
        Dim cmd As New OleDbCommand("Select " & TSList(nTS, 1, "", "Sum(") & " from NL" & VER & " WHERE (" & Crit & ") and CC=?", conn)
        cmd.Parameters.AddWithValue("?", If(CCTemp, ""))
        Using rdr As OleDbDataReader = cmd.ExecuteReader()
            If rdr.Read() Then
                For i = 1 To 12
                    If Not IsDBNull(rdr(i - 1)) Then v(i) = rdr(i - 1)
                Next
            End If
        End Using
        Return v
    End Function

    ' Writes months First to 12 of v into the nTS columns of the CCTemp rows that meet Crit.
    Private Sub TSSet(conn As OleDbConnection, nTS As String, v() As Double, First As Integer, Crit As String)
        Dim cmd As New OleDbCommand("UPDATE NL" & VER & " SET " & TSList(nTS, First, "=?") & " WHERE " & Crit & " and CC=?", conn)
        For i = First To 12
            cmd.Parameters.AddWithValue("?", Math.Round(v(i), 2))
        Next
        cmd.Parameters.AddWithValue("?", If(CCTemp, ""))
        cmd.ExecuteNonQuery()
    End Sub

    ' "nTS_First" to "nTS_12" joined by commas, each wrapped as Pre(..) and followed by Post (# = month).
    Private Function TSList(nTS As String, First As Integer, Post As String, Optional Pre As String = "") As String
        Dim s As New List(Of String)
        For i = First To 12
            s.Add(Pre & nTS & "_" & i & If(Pre = "", "", ")") & Post.Replace("#", CStr(i)))
        Next
        Return String.Join(",", s)
    End Function
End Module
