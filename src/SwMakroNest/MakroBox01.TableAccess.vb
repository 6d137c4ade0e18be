' Wraps single SQL statements against an SQLite database (via Devart's provider) as form helpers,
' and holds two double-click handlers that flip text values in the macro panel. Each data helper
' opens its own connection from a connection string, runs one command and closes the connection.
' Errors are caught and shown in a message box rather than thrown, so a caller gets the function's
' default value on failure. A column argument equal to "-x-" means "no filter on this column", and
' the helpers pick a shorter WHERE clause for it. Null filter values are bound as empty strings.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports Devart.Data.SQLite
Imports System.ComponentModel

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the largest ID in the table by reading every row in ascending ID order and keeping
    ''' the last one read. For example, IDs 3, 7 and 12 give 12. An empty table or an error gives 0.
    ''' </summary>
    Private Function WertIdMax(ConnStr As String, Tabele As String) As Long
        Dim SQLiteSwConnection As SQLiteConnection = New SQLiteConnection(ConnStr)
        Dim SQLiteSwCmd As SQLiteCommand = SQLiteSwConnection.CreateCommand
        ' This command object is replaced a few lines later. The command that actually runs comes
        ' from the second CreateCommand call after Open.
        SQLiteSwCmd.CommandText = ""
        SQLiteSwConnection.Open()
        SQLiteSwCmd = SQLiteSwConnection.CreateCommand
        Dim myReaderSQLiteSw As SQLiteDataReader
        Dim swId As Long = 0
        SQLiteSwCmd.CommandText = "SELECT * FROM " + Tabele + " ORDER By ID;"
        Try
            myReaderSQLiteSw = SQLiteSwCmd.ExecuteReader()
            Do While myReaderSQLiteSw.Read
                ' Each row overwrites swId, so only the final, highest ID is kept.
                swId = myReaderSQLiteSw("ID")
            Loop
            myReaderSQLiteSw.Close()
            SQLiteSwConnection.Close()
            ' Closing twice does no harm. The state check only closes again if the connection is
            ' still open.
            If IsNothing(SQLiteSwConnection) = False Then
                If SQLiteSwConnection.State = ConnectionState.Open Then SQLiteSwConnection.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("WertIdMax", ex.Message)
        End Try
        Return swId
    End Function
    ''' <summary>
    ''' Reads column LesenIn from rows where FieldA equals FieldFilterA and, unless FieldB is "-x-",
    ''' where FieldB also equals FieldFilterB. It returns the value from the last matching row, or
    ''' "-x-" when no row matches.
    ''' </summary>
    Private Function WertStrAuslesen(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String,
                                     FieldB As String, FieldFilterB As String, LesenIn As String) As String

        Dim tmptext As String
        Dim SQLiteSwConnection As SQLiteConnection = New SQLiteConnection(ConnStr)
        Dim SQLiteSwCmd As SQLiteCommand = SQLiteSwConnection.CreateCommand
        SQLiteSwCmd.CommandText = ""
        SQLiteSwConnection.Open()
        SQLiteSwCmd = SQLiteSwConnection.CreateCommand
        Dim myReaderSQLiteSw As SQLiteDataReader
        ' "-x-" is both the result for "nothing found" and the value shown in the message box if
        ' the query fails.
        tmptext = "-x-"
        ' A FieldB of "-x-" drops the second condition, so no pB parameter is bound.
        If FieldB = "-x-" Then
            SQLiteSwCmd.CommandText = "Select * FROM " + Tabele + " WHERE " + FieldA + " = :pA;"
        Else
            SQLiteSwCmd.CommandText = "SELECT * FROM " + Tabele + " WHERE " + FieldA + " = :pA And " + FieldB + " = :pB;"
            SQLiteSwCmd.Parameters.AddWithValue("pB", If(FieldFilterB, ""))
        End If
        SQLiteSwCmd.Parameters.AddWithValue("pA", If(FieldFilterA, ""))
        Try
            myReaderSQLiteSw = Nothing
            myReaderSQLiteSw = SQLiteSwCmd.ExecuteReader()

            Do While myReaderSQLiteSw.Read
                ' With several matches, later rows overwrite earlier ones. The result therefore
                ' depends on the order SQLite returns rows in, because the query has no ORDER BY.
                tmptext = myReaderSQLiteSw(LesenIn)
            Loop
            myReaderSQLiteSw.Close()
            SQLiteSwConnection.Close()
            If IsNothing(SQLiteSwConnection) = False Then
                If SQLiteSwConnection.State = ConnectionState.Open Then SQLiteSwConnection.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(tmptext, ex.Message)
        End Try

        Return tmptext
    End Function
    ''' <summary>
    ''' Sets FieldToUpdate to WertToUpdate on every row matching the one or two filter conditions.
    ''' It returns the number of rows changed: 0 when nothing matched or the command failed.
    ''' </summary>
    Private Function WertUpdateStr(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, FieldToUpdate As String, WertToUpdate As String) As Long
        Dim SwId As Long = 0
        Dim SQLiteSwConnection As SQLiteConnection = New SQLiteConnection(ConnStr)
        Dim SQLiteSwCmd As SQLiteCommand = SQLiteSwConnection.CreateCommand

        SQLiteSwCmd.CommandText = ""
        SQLiteSwConnection.Open()
        SQLiteSwCmd = SQLiteSwConnection.CreateCommand
        If FieldB = "-x-" Then
            ' Only the table name is quoted. Column names are inserted as given, and all values go
            ' through named parameters.
            SQLiteSwCmd.CommandText = "UPDATE '" & Tabele & "' SET " & FieldToUpdate & " = :pWert WHERE " & FieldA & " = :pA;"
        Else
            SQLiteSwCmd.CommandText = "UPDATE '" & Tabele & "' SET " & FieldToUpdate & " = :pWert WHERE " & FieldA & " = :pA And " & FieldB & " = :pB;"
            SQLiteSwCmd.Parameters.AddWithValue("pB", If(FieldFilterB, ""))
        End If
        SQLiteSwCmd.Parameters.AddWithValue("pWert", If(WertToUpdate, ""))
        SQLiteSwCmd.Parameters.AddWithValue("pA", If(FieldFilterA, ""))

        Try
            ' ExecuteNonQuery returns the affected-row count, which the caller receives as SwId.
            SwId = SQLiteSwCmd.ExecuteNonQuery()
            SQLiteSwConnection.Close()
            If IsNothing(SQLiteSwConnection) = False Then
                If SQLiteSwConnection.State = ConnectionState.Open Then SQLiteSwConnection.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("WertUpdateStr", ex.Message)
        End Try
        Return SwId
    End Function
    ''' <summary>
    ''' Works like WertStrAuslesen but returns a Long. The result is the LesenIn value of the last
    ''' matching row, or 0 when no row matches or an error occurs.
    ''' </summary>
    Private Function WertLongAuslesen(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, LesenIn As String) As Long
        Dim SwId As Long = 0
        Dim SwConnection As SQLiteConnection = New SQLiteConnection(ConnStr)
        Dim SwCmd As SQLiteCommand = SwConnection.CreateCommand
        SwCmd.CommandText = ""
        SwConnection.Open()
        SwCmd = SwConnection.CreateCommand
        If FieldB = "-x-" Then
            SwCmd.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = :pA;"
        Else
            SwCmd.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = :pA And " & FieldB & " = :pB;"
            SwCmd.Parameters.AddWithValue("pB", If(FieldFilterB, ""))
        End If
        SwCmd.Parameters.AddWithValue("pA", If(FieldFilterA, ""))
        Try
            Dim myReaderSw As SQLiteDataReader = SwCmd.ExecuteReader()
            Do While myReaderSw.Read
                ' The column value is converted to Long implicitly. A value that cannot be
                ' converted raises an exception and reaches the catch block, so the result stays
                ' at whatever was read before.
                SwId = myReaderSw(LesenIn)

            Loop
            myReaderSw.Close()
            SwConnection.Close()
            If IsNothing(SwConnection) = False Then
                If SwConnection.State = ConnectionState.Open Then SwConnection.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("", ex.Message)
        End Try

        Return SwId
    End Function
    ''' <summary>
    ''' Three-condition version of WertStrAuslesen. It uses the class-level ConnString rather than a
    ''' parameter, and returns "-x-" when nothing matches.
    ''' </summary>
    Private Function WertStrAuslesenx3(Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, FieldC As String, FieldFilterC As String, LesenIn As String) As String
        Dim tmptext As String
        Dim SwConnection As SQLiteConnection = New SQLiteConnection(ConnString)
        Dim SwCmd As SQLiteCommand = SwConnection.CreateCommand

        SwCmd.CommandText = ""
        SwConnection.Open()
        SwCmd = SwConnection.CreateCommand
        tmptext = "-x-"
        ' The full three-column query is the default. It is narrowed below when FieldC, or both
        ' FieldB and FieldC, are "-x-".
        SwCmd.CommandText = "SELECT * FROM " + Tabele + " WHERE " + FieldA + " = :pA And " + FieldB + " = :pB And " + FieldC + " = :pC;"

        If FieldB = "-x-" And FieldC = "-x-" Then
            SwCmd.CommandText = "SELECT * FROM " + Tabele + " WHERE " + FieldA + " = :pA;"

        ElseIf FieldC = "-x-" Then

            SwCmd.CommandText = "SELECT * FROM " + Tabele + " WHERE " + FieldA + " = :pA And " + FieldB + " = :pB;"


        End If
        SwCmd.Parameters.AddWithValue("pA", If(FieldFilterA, ""))
        ' pB is bound whenever the chosen query contains :pB, meaning every case except the one
        ' where both FieldB and FieldC are "-x-".
        If Not (FieldB = "-x-" And FieldC = "-x-") Then SwCmd.Parameters.AddWithValue("pB", If(FieldFilterB, ""))
        ' pC is bound only when FieldC is a real column, matching the three-column query.
        If FieldC <> "-x-" Then SwCmd.Parameters.AddWithValue("pC", If(FieldFilterC, ""))
        Try
            Dim myReaderSw As SQLiteDataReader = SwCmd.ExecuteReader()
            Do While myReaderSw.Read
                tmptext = myReaderSw(LesenIn)

            Loop
            myReaderSw.Close()
            SwConnection.Close()
            If IsNothing(SwConnection) = False Then
                If SwConnection.State = ConnectionState.Open Then SwConnection.Close()
            End If
        Catch ex As Exception
            MessageBox.Show(" WertStrAuslesenx3", ex.Message)
        End Try

        Return tmptext
    End Function
    ''' <summary>
    ''' Deletes rows matching up to three column/value pairs and returns the number of rows deleted,
    ''' or 0 on error.
    ''' </summary>
    Private Function Loeschen_aus_Tbl(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, FieldC As String, FieldFilterC As String) As Integer

        Dim myRecord As Integer = 0
        Dim SQLiteSwConnection As SQLiteConnection = New SQLiteConnection(ConnStr)
        SQLiteSwConnection.Open()
        Dim SQLiteSwCMD As SQLiteCommand = SQLiteSwConnection.CreateCommand

        SQLiteSwCMD.CommandText = "DELETE FROM " + Tabele + " WHERE " + FieldA + " = :pA And " + FieldB + " = :pB And " + FieldC + " =  :pC;"

        If FieldC = "-x-" Then
            SQLiteSwCMD.CommandText = "DELETE FROM " + Tabele + " WHERE " + FieldA + " = :pA And " + FieldB + " = :pB;"


        End If
        ' This check runs after the FieldC check and overrides it. When FieldB is "-x-", only
        ' FieldA filters, whatever FieldC holds.
        If FieldB = "-x-" Then
            SQLiteSwCMD.CommandText = "DELETE FROM " + Tabele + " WHERE " + FieldA + " = :pA;"
        End If
        SQLiteSwCMD.Parameters.AddWithValue("pA", If(FieldFilterA, ""))
        If FieldB <> "-x-" Then SQLiteSwCMD.Parameters.AddWithValue("pB", If(FieldFilterB, ""))
        ' pC is bound only when the three-condition text survived, meaning FieldB and FieldC are
        ' both real columns.
        If FieldB <> "-x-" And FieldC <> "-x-" Then SQLiteSwCMD.Parameters.AddWithValue("pC", If(FieldFilterC, ""))
        Try
            myRecord = SQLiteSwCMD.ExecuteNonQuery()
            SQLiteSwConnection.Close()
            If IsNothing(SQLiteSwConnection) = False Then
                If SQLiteSwConnection.State = ConnectionState.Open Then SQLiteSwConnection.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("Loeschen_aus_Tbl: " + ex.Message)
        End Try
        Return myRecord

    End Function
    ''' <summary>
    ''' Deletes rows whose strColumnName equals strToDelete and returns the count. If both arguments
    ''' are "-x-", it deletes every row in the table.
    ''' </summary>
    Private Function DeleteFromTable(tblName As String, strColumnName As String, strToDelete As String, ConnStr As String) As Long

        Dim sqlDeleteReturn As Long = 0
        Dim SQLiteConnection As SQLiteConnection = New SQLiteConnection(ConnStr)


        Try

            SQLiteConnection.Open()
            Dim SQLiteCMD As SQLiteCommand = SQLiteConnection.CreateCommand

            SQLiteCMD.CommandText = "DELETE FROM " + tblName + " WHERE " + strColumnName + " = :pWert;"
            ' The full-table DELETE has no parameter, so pWert is bound only in the filtered case.
            If strColumnName = "-x-" And strToDelete = "-x-" Then SQLiteCMD.CommandText = "DELETE FROM " & tblName & ";" Else SQLiteCMD.Parameters.AddWithValue("pWert", If(strToDelete, ""))
            sqlDeleteReturn = SQLiteCMD.ExecuteNonQuery()
            SQLiteConnection.Close()
            If IsNothing(SQLiteConnection) = False Then
                If SQLiteConnection.State = ConnectionState.Open Then SQLiteConnection.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("DeleteFromTable: " + ex.Message)
        End Try
        Return sqlDeleteReturn

    End Function
    ''' <summary>
    ''' Deletes rows where strColumnName equals an integer. The number is written directly into the
    ''' SQL text, so no parameter is needed.
    ''' </summary>
    Private Function DeleteFromTableId(tblName As String, strColumnName As String, IdToDelete As Integer, ConnStr As String) As Long

        Dim sqlDeleteReturn As Long = 0


        Try
            Dim SQLiteConnection As SQLiteConnection = New SQLiteConnection(ConnStr)

            SQLiteConnection.Open()
            Dim SQLiteCMD As SQLiteCommand = SQLiteConnection.CreateCommand

            SQLiteCMD.CommandText = "DELETE FROM " + tblName + " WHERE " + strColumnName + " = " & IdToDelete & ";"
            sqlDeleteReturn = SQLiteCMD.ExecuteNonQuery()
            SQLiteConnection.Close()

        Catch ex As Exception
            MessageBox.Show("DeleteFromTableId: " + ex.Message)
        End Try
        Return sqlDeleteReturn

    End Function
    ''' <summary>
    ''' Deletes rows whose column starts with strToDelete. A "%" is appended, so "Abc" removes
    ''' "Abc", "Abc1" and "AbcX". SQLite's LIKE ignores ASCII case, and any "%" or "_" inside
    ''' strToDelete also acts as a wildcard.
    ''' </summary>
    Private Function DeleteFromTableLike(tblName As String, strColumnName As String, strToDelete As String, ConnStr As String) As Long

        Dim sqlDeleteReturn As Long = 0

        Try
            Dim SQLiteConnection As SQLiteConnection = New SQLiteConnection(ConnStr)
            SQLiteConnection.Open()
            Dim SQLiteCMD As SQLiteCommand = SQLiteConnection.CreateCommand

            SQLiteCMD.CommandText = "DELETE FROM " + tblName + " WHERE " + strColumnName + " Like :pWert;"
            SQLiteCMD.Parameters.AddWithValue("pWert", strToDelete & "%")
            sqlDeleteReturn = SQLiteCMD.ExecuteNonQuery()
            SQLiteConnection.Close()
            If IsNothing(SQLiteConnection) = False Then
                If SQLiteConnection.State = ConnectionState.Open Then SQLiteConnection.Close()
            End If
        Catch ex As Exception
            MessageBox.Show("DeleteFromTableLike: " + ex.Message)
        End Try
        Return sqlDeleteReturn

    End Function
    ''' <summary>
    ''' Inserts one row whose column list comes from the table's own schema. The first column is
    ''' skipped. Column k (k ≥ 1) receives strValueArray(k-1) through parameter :vk, and columns
    ''' beyond the array get a fixed placeholder string. It returns the inserted-row count, or 0 on
    ''' error.
    ''' </summary>
    Private Function InsertInTable(ConnStr As String, TableName As String, strValueArray As String()) As Long

        Dim myResult As Long = 0
        Dim upperBound As Integer = strValueArray.GetUpperBound(0) ' z.B. 4


        Dim FieldName As String
        Dim FieldNames As String
        Dim FieldValue As String
        Dim insertValues As New List(Of String)

        Dim teilzaehler As Integer = 0
        Dim Da As SQLiteDataAdapter
        Dim Ds As DataSet
        Dim Dt As DataTable = New DataTable
        Dim Co As SQLiteConnection
        Dim Cm As SQLiteCommand
        Dim dtc As DataTableCollection
        Try
            FieldNames = "INSERT INTO " + TableName

            FieldName = " ("
            FieldValue = " VALUES( "


            Co = New SQLiteConnection(ConnStr)
            Co.Open()
            Cm = Co.CreateCommand
            ' The whole table is loaded into a DataSet only to learn its column names and their
            ' order.
            Cm.CommandText = "SELECT * FROM " + TableName
            Da = New SQLiteDataAdapter(Cm.CommandText, Co)
            Ds = New DataSet
            Da.Fill(Ds, TableName)
            dtc = Ds.Tables
            For Each dc In dtc(0).Columns
                Select Case teilzaehler
                    ' Column 0 gets no name and no value, so the database supplies that column's
                    ' value.
                    Case 0
                    Case 1
                        FieldName = FieldName & (dc.ColumnName)

                        FieldValue = FieldValue + ":v" & teilzaehler
                        ' The first inserted column always reads strValueArray(0). An empty array
                        ' therefore raises here and the function returns 0.
                        insertValues.Add(strValueArray(teilzaehler - 1)) ' Neuer Wert
                    Case Else
                        FieldName = FieldName + "," & (dc.ColumnName)

                        FieldValue = FieldValue + ",:v" & teilzaehler
                        ' For example, five columns and two values give an upperBound of 1. Column
                        ' 1 gets value 0, column 2 gets value 1, and columns 3 and 4 exceed
                        ' upperBound + 1 (which is 2), so they get the placeholder. Values beyond
                        ' the column count are ignored.
                        If teilzaehler > upperBound + 1 Then
                            insertValues.Add(Chr(45) + Chr(120) + Chr(45))
                        Else
                            insertValues.Add(strValueArray(teilzaehler - 1))
                        End If

                End Select
                teilzaehler = teilzaehler + 1
            Next
            ' Holds the column count only temporarily. It is reset and replaced by the insert
            ' result further down.
            myResult = teilzaehler


            Co.Close()
            If IsNothing(Co) = False Then
                If Co.State = ConnectionState.Open Then Co.Close()
            End If

            FieldName = FieldName + ")"

            FieldValue = FieldValue + ")"

            Dim myInsertCmd As SQLiteCommand

            FieldNames = FieldNames + FieldName + FieldValue ' Insert CommandString

            Dim conClient As New SQLiteConnection(ConnStr)
            conClient.Open()
            myInsertCmd = conClient.CreateCommand
            myInsertCmd.CommandText = FieldNames ' Insert Befehlstring
            For valueIndex As Integer = 0 To insertValues.Count - 1
                ' insertValues(0) is bound to v1, which matches the :v1 placeholder created for
                ' teilzaehler 1. The list index and parameter number stay one apart.
                myInsertCmd.Parameters.AddWithValue("v" & (valueIndex + 1), If(insertValues(valueIndex), ""))
            Next
            myResult = 0
            myResult = myInsertCmd.ExecuteNonQuery()
            conClient.Close()
            If IsNothing(conClient) = False Then
                If conClient.State = ConnectionState.Open Then conClient.Close()
                conClient = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("InsertInTable " + ex.Message + vbCrLf)
        End Try
        Return myResult
    End Function
    ''' <summary>
    ''' Sets one column on the row with the given ID and returns the affected-row count. It is 0 if
    ''' no row has that ID or the command fails.
    ''' </summary>
    Private Function TextUpdateId(ConnStr As String, Tabele As String, IdUpd As Long, FieldName As String, FieldText As String) As Long
        Dim Added As Long = 0
        Dim SQLiteSwConnection As SQLiteConnection = New SQLiteConnection(ConnStr)
        Dim SQLiteSwCMD As SQLiteCommand = SQLiteSwConnection.CreateCommand
        SQLiteSwCMD.CommandText = ""
        SQLiteSwConnection.Open()
        SQLiteSwCMD = SQLiteSwConnection.CreateCommand
        SQLiteSwCMD.CommandText = " UPDATE " + Tabele + " SET " + FieldName + " = :pText WHERE ID = " & IdUpd & ";"
        SQLiteSwCMD.Parameters.AddWithValue("pText", If(FieldText, ""))

        Try
            Added = SQLiteSwCMD.ExecuteNonQuery()
            SQLiteSwConnection.Close()
            If IsNothing(SQLiteSwConnection) = False Then
                If SQLiteSwConnection.State = ConnectionState.Open Then SQLiteSwConnection.Close()

            End If
        Catch ex As Exception
            MessageBox.Show("TextUpdateId", ex.Message)
        End Try
        Return Added
    End Function
    ''' <summary>
    ''' Collects column Field from matching rows, ordered by Sort, into a string array. Both filters
    ''' may be "-x-" to read all rows. Null cells become ".". With no matching rows, the result is a
    ''' one-element array holding Nothing. On error, the result itself is Nothing.
    ''' </summary>
    Private Function ArrayFillAlles(ConnStr As String, Tabele As String, Field As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, Sort As String) As String()

        Dim tmpStringArray As String() = Nothing

        Dim ArFAu As String() = New String(0) {}
        Dim i As Integer = 0
        Dim myReader As SQLiteDataReader
        Dim SQLiteSwConnection As New SQLiteConnection(ConnStr)
        Dim SQLiteSwCmd As SQLiteCommand = SQLiteSwConnection.CreateCommand
        SQLiteSwCmd.CommandText = "SELECT * FROM " + Tabele + " WHERE " + FieldA + " = :pA And " + FieldB + " = :pB ORDER by " + Sort + ";"

        ' When FieldA is "-x-", the second filter alone is not used. A real FieldB with a "-x-"
        ' FieldA keeps the two-condition query.
        If FieldA = "-x-" And FieldB = "-x-" Then

            SQLiteSwCmd.CommandText = "SELECT * FROM " + Tabele + " ORDER by " + Sort + ";"
        End If
        If FieldA <> "-x-" And FieldB = "-x-" Then
            SQLiteSwCmd.CommandText = "SELECT * FROM " + Tabele + " WHERE " + FieldA + " = :pA ORDER by " + Sort + ";"
        End If
        If Not (FieldA = "-x-" And FieldB = "-x-") Then SQLiteSwCmd.Parameters.AddWithValue("pA", If(FieldFilterA, ""))
        If FieldB <> "-x-" Then SQLiteSwCmd.Parameters.AddWithValue("pB", If(FieldFilterB, ""))
        Try
            SQLiteSwConnection.Open()

            myReader = SQLiteSwCmd.ExecuteReader()

            Do While myReader.Read
                ' The array grows by one slot per row, overwriting the single preset slot on the
                ' first row.
                ReDim Preserve ArFAu(i)
                If IsDBNull(myReader(Field)) Then

                    ArFAu(i) = "."
                Else
                    ArFAu(i) = myReader(Field)
                End If
                i = i + 1


            Loop
            myReader.Close()
            SQLiteSwConnection.Close()
            myReader = Nothing


            If SQLiteSwConnection.State = ConnectionState.Open Then SQLiteSwConnection.Close()
            tmpStringArray = ArFAu
        Catch ex As Exception
            MessageBox.Show("ArrayFillAlles: " + ex.Message)
        End Try
        Return tmpStringArray
    End Function
    ''' <summary>
    ''' Toggles a TextBox in FlpMakroKette between "Yes" and "No". The TextBox is found by the name
    ''' of the control that raised the event, searching nested controls too. Any other text becomes
    ''' "No".
    ''' </summary>
    Private Sub YesNoDblClick(sender As Object, e As EventArgs)
        Dim SearchString As String = sender.name
        ' Finding the panel by name means the handler works on whichever FlpMakroKette currently
        ' exists under flpNestSw.
        Dim flpMakroKetteA As Control() = Me.flpNestSw.Controls.Find("FlpMakroKette", True)
        Dim flpMakroKette As FlowLayoutPanel = flpMakroKetteA(0)
        Dim control1 As Control() = flpMakroKette.Controls.Find(SearchString, True)
        ' Takes the first control found with the sender's name and treats it as a TextBox.
        Dim cbx1 As TextBox = control1(0)
        Select Case cbx1.Text
            Case "Yes"
                cbx1.Text = "No"
            Case "No"
                cbx1.Text = "Yes"
            Case Else
                cbx1.Text = "No"
        End Select

    End Sub
    ''' <summary>
    ''' Same lookup as YesNoDblClick, but flips between "True" and "False", and any other text
    ''' becomes "False".
    ''' </summary>
    Private Sub TrueFalseDblClick(sender As Object, e As EventArgs)
        Dim SearchString As String = sender.name
        Dim flpMakroKetteA As Control() = Me.flpNestSw.Controls.Find("FlpMakroKette", True)
        Dim flpMakroKette As FlowLayoutPanel = flpMakroKetteA(0)
        Dim control1 As Control() = flpMakroKette.Controls.Find(SearchString, True)
        Dim cbx1 As TextBox = control1(0)
        Select Case cbx1.Text
            Case "True"
                cbx1.Text = "False"
            Case "False"
                cbx1.Text = "True"
            Case Else
                cbx1.Text = "False"
        End Select

    End Sub

End Class

End Namespace
