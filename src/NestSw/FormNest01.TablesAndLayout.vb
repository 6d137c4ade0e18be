' Wraps SQLite access for the form in small helpers. Each helper opens a new connection, runs one
' command, closes the connection and returns a row count or the value it read. Caught exceptions
' are shown in a message box instead of being rethrown. String filter values are bound as
' parameters with Nothing turned into an empty string, while table, column and sort names, and
' numeric IDs, are spliced into the SQL text. Passing "-x-" as a field name makes most helpers
' leave out that filter. Two double-click handlers flip a text box between paired words, and the
' designer part builds the menu strip, the docked flow panel and the context menus.
Imports System.Data.SQLite
Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

#Region "DB Funtions"

    ''' <summary>
    ''' Sets FieldToUpdate to WertToUpdate in every row of Tabele where FieldA equals FieldFilterA
    ''' and, unless FieldB is "-x-", FieldB equals FieldFilterB. Returns the count of changed rows,
    ''' or 0 when the command throws. Open runs before the Try, so a connection failure reaches the
    ''' caller as an exception.
    ''' </summary>
    Private Function WertUpdateStr(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String,
                                FieldB As String, FieldFilterB As String, FieldToUpdate As String,
                                WertToUpdate As String) As Long
        Dim myConn = New SQLiteConnection(ConnStr)
        Dim myCommand As SQLiteCommand = myConn.CreateCommand
        myCommand.CommandText = ""
        myConn.Open()
        myCommand = myConn.CreateCommand
        WertUpdateStr = 0
        If FieldB = "-x-" Then
            myCommand.CommandText = "UPDATE '" & Tabele & "' SET " & FieldToUpdate & " = @Wert WHERE " & FieldA & " = @FilterA;"
        Else
            myCommand.CommandText = "UPDATE '" & Tabele & "' SET " & FieldToUpdate & " = @Wert WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB;"
        End If
        ' Nothing is bound as "", so a missing filter value matches rows holding an empty string,
        ' not rows holding NULL.
        myCommand.Parameters.AddWithValue("@Wert", If(WertToUpdate, ""))
        myCommand.Parameters.AddWithValue("@FilterA", If(FieldFilterA, ""))
        ' @FilterB is bound in both branches, even when the single-filter statement does not
        ' reference it.
        myCommand.Parameters.AddWithValue("@FilterB", If(FieldFilterB, ""))
        Try
            WertUpdateStr = myCommand.ExecuteNonQuery
            myConn.Close()
            If myConn IsNot Nothing Then
                If myConn.State = ConnectionState.Open Then
                    myConn.Close()
                End If
            End If
        Catch ex As Exception
            myConn.Close()
            ' MessageBox.Show(text, caption) puts the method name in the body and the exception
            ' text in the title bar; the connection is closed before the message appears.
            MessageBox.Show("WertUpdateStr", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Reads column LesenIn as a Long from rows matching FieldA, and FieldB unless it is "-x-".
    ''' Each row read overwrites the result, so the last matching row wins: rows holding 5 then 7
    ''' return 7, and no match returns 0. As in the update helper, Open sits before the Try.
    ''' </summary>
    Private Function WertLongAuslesen(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String,
                                FieldB As String, FieldFilterB As String, LesenIn As String) As Long
        Dim myConn = New SQLiteConnection(ConnStr)
        Dim myCommand As SQLiteCommand = myConn.CreateCommand
        myCommand.CommandText = ""
        myConn.Open()
        myCommand = myConn.CreateCommand
        WertLongAuslesen = 0
        If FieldB = "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA;"
        Else
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA &
                    " = @FilterA And " & FieldB & " = @FilterB;"
        End If
        myCommand.Parameters.AddWithValue("@FilterA", If(FieldFilterA, ""))
        myCommand.Parameters.AddWithValue("@FilterB", If(FieldFilterB, ""))
        Try
            Dim myReader As SQLiteDataReader = myCommand.ExecuteReader()
            While myReader.Read
                ' CLng throws on a NULL or non-numeric cell; the catch then shows the message and
                ' the function returns whatever earlier rows set, or 0.
                WertLongAuslesen = CLng(myReader(LesenIn))
            End While
            myReader.Close()
            myConn.Close()
            If myConn IsNot Nothing Then
                If myConn.State = ConnectionState.Open Then
                    myConn.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Works like WertLongAuslesen (last matching row wins) but returns text, takes the connection
    ''' string from the form's ConnString member, and supports up to three filters. The result
    ''' starts as "-x-", so a caller can tell "no row found" apart from a row holding an empty
    ''' string.
    ''' </summary>
    Private Function WertStrAuslesenx3(Tabele As String, FieldA As String,
                                              FieldFilterA As String, FieldB As String, FieldFilterB As String,
                                              FieldC As String, FieldFilterC As String, LesenIn As String) As String
        Dim myConn = New SQLiteConnection(ConnString)
        Dim myCommand As SQLiteCommand = myConn.CreateCommand
        myCommand.CommandText = ""
        myConn.Open()
        myCommand = myConn.CreateCommand
        WertStrAuslesenx3 = "-x-"
        ' The three-filter statement is the default and the two checks below narrow it: FieldB and
        ' FieldC both "-x-" gives one filter, and only FieldC "-x-" gives two.
        myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB And " & FieldC & " = @FilterC;"
        If FieldB = "-x-" And FieldC = "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA;"
        End If
        If FieldC = "-x-" And FieldB <> "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB;"
        End If
        myCommand.Parameters.AddWithValue("@FilterA", If(FieldFilterA, ""))
        myCommand.Parameters.AddWithValue("@FilterB", If(FieldFilterB, ""))
        myCommand.Parameters.AddWithValue("@FilterC", If(FieldFilterC, ""))
        Try
            Dim myReader As SQLiteDataReader = myCommand.ExecuteReader()
            While myReader.Read
                ' CStr fails on a NULL cell, which lands in the catch with the result still at its
                ' last assigned value.
                WertStrAuslesenx3 = CStr(myReader(LesenIn))
            End While
            myReader.Close()
            myConn.Close()
            If myConn IsNot Nothing Then
                If myConn.State = ConnectionState.Open Then
                    myConn.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(" WertStrAuslesenx3", ex.Message)
        End Try
    End Function


    ''' <summary>
    ''' Deletes rows matching up to three filters and returns how many went, or 0 on a caught error.
    ''' Open is outside the Try, so a failed open propagates to the caller.
    ''' </summary>
    Private Function Loeschen_aus_Tbl(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String,
                                      FieldB As String, FieldFilterB As String, FieldC As String,
                                      FieldFilterC As String) As Integer
        Dim RowsDeleted = 0
        Dim myConn = New SQLiteConnection(ConnStr)
        myConn.Open()
        Dim myCommand As SQLiteCommand = myConn.CreateCommand
        myCommand.CommandText = "DELETE FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB And " & FieldC & " =  @FilterC;"
        If FieldC = "-x-" Then
            myCommand.CommandText = "DELETE FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " & FieldB & " = @FilterB;"
        End If
        ' This check runs after the FieldC one, so FieldB "-x-" wins: with FieldB "-x-" and FieldC
        ' "Name", only the FieldA filter remains.
        If FieldB = "-x-" Then
            myCommand.CommandText = "DELETE FROM " & Tabele & " WHERE " & FieldA & " = @FilterA;"
        End If
        myCommand.Parameters.AddWithValue("@FilterA", If(FieldFilterA, ""))
        myCommand.Parameters.AddWithValue("@FilterB", If(FieldFilterB, ""))
        myCommand.Parameters.AddWithValue("@FilterC", If(FieldFilterC, ""))
        Try
            RowsDeleted = myCommand.ExecuteNonQuery
            myConn.Close()
            If myConn IsNot Nothing Then
                If myConn.State = ConnectionState.Open Then
                    myConn.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("Loeschen_aus_Tbl: " & ex.Message)
        End Try
        Return RowsDeleted
    End Function

    ''' <summary>
    ''' Deletes rows whose strColumnName equals strToDelete and returns the count. Here Open is
    ''' inside the Try, so any failure shows a message and returns 0.
    ''' </summary>
    Private Function DeleteFromTable(tblName As String, strColumnName As String, strToDelete As String,
                                     ConnStr As String) As Long
        Dim Deleted As Long = 0

        Dim sqlConnectionSQLite As New SQLiteConnection(ConnStr)
        Try
            sqlConnectionSQLite.Open()
            Dim sqlCommand As SQLiteCommand = sqlConnectionSQLite.CreateCommand
            sqlCommand.CommandText = "DELETE FROM " & tblName & " WHERE " & strColumnName & " = @ToDelete;"
            ' Setting both arguments to "-x-" drops the WHERE clause and empties the whole table.
            If strColumnName = "-x-" And strToDelete = "-x-" Then
                sqlCommand.CommandText = "DELETE FROM " & tblName & ";"
            End If
            sqlCommand.Parameters.AddWithValue("@ToDelete", If(strToDelete, ""))
            Deleted = sqlCommand.ExecuteNonQuery
            sqlConnectionSQLite.Close()
            If sqlConnectionSQLite IsNot Nothing Then
                If sqlConnectionSQLite.State = ConnectionState.Open Then
                    sqlConnectionSQLite.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("DeleteFromTable: " & ex.Message)
        End Try
        Return Deleted
    End Function

    ''' <summary>
    ''' Deletes by an integer key that is written into the SQL as its digits, so no parameter is
    ''' bound. Returns the row count, or 0 on error.
    ''' </summary>
    Private Function DeleteFromTableId(tblName As String, strColumnName As String, IdToDelete As Integer,
                                     ConnStr As String) As Long
        Dim Deleted As Long = 0
        Try
            Dim sqlConnectionSQLite As New SQLiteConnection(ConnStr)
            sqlConnectionSQLite.Open()
            Dim sqlCommand As SQLiteCommand = sqlConnectionSQLite.CreateCommand
            sqlCommand.CommandText = "DELETE FROM " & tblName & " WHERE " & strColumnName & " = " & IdToDelete & ";"
            Deleted = sqlCommand.ExecuteNonQuery
            sqlConnectionSQLite.Close()
            If sqlConnectionSQLite IsNot Nothing Then
                If sqlConnectionSQLite.State = ConnectionState.Open Then
                    sqlConnectionSQLite.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("DeleteFromTableId: " & ex.Message)
        End Try
        Return Deleted
    End Function


    ''' <summary>
    ''' Prefix delete: the value gets "%" appended, so "AB" removes rows whose column starts with
    ''' AB. A % or _ inside the value also acts as a wildcard. Nothing or "" becomes "%" alone,
    ''' which matches every non-NULL value. SQLite LIKE ignores ASCII case by default.
    ''' </summary>
    Private Function DeleteFromTableLike(tblName As String, strColumnName As String, strToDelete As String,
                                         ConnStr As String) As Long
        Dim Deleted As Long = 0
        Try
            Dim sqlConnectionSQLite As New SQLiteConnection(ConnStr)
            sqlConnectionSQLite.Open()
            Dim sqlCommand As SQLiteCommand = sqlConnectionSQLite.CreateCommand
            sqlCommand.CommandText = "DELETE FROM " & tblName & " WHERE " & strColumnName & " Like @ToDelete;"
            sqlCommand.Parameters.AddWithValue("@ToDelete", strToDelete & "%")
            Deleted = sqlCommand.ExecuteNonQuery()
            sqlConnectionSQLite.Close()
            If sqlConnectionSQLite IsNot Nothing Then
                If sqlConnectionSQLite.State = ConnectionState.Open Then
                    sqlConnectionSQLite.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("DeleteFromTableLike: " & ex.Message)
        End Try
        Return Deleted
    End Function

    ''' <summary>
    ''' Builds an INSERT from the table's own column order. It reads the table once to learn the
    ''' columns, skips the first column, and binds column k (counting from 1) to strValueArray(k -
    ''' 1). Example with columns ID, Name, Size, Note and the array {"A", "3"}: iLast is 1, Name
    ''' gets "A", Size gets "3", and Note, whose index 3 exceeds iLast + 1, gets "-x-". Array
    ''' entries past the last column are ignored. Returns the inserted row count.
    ''' </summary>
    Private Function InsertInTable(ConnStr As String, TableName As String, strValueArray() As String) As Long
        'Create the INSERT Statement dynamically
        Dim sumTableFields As Integer = 0
        Dim iLast As Integer = strValueArray.GetUpperBound(0)
        Dim sqlCommand As SQLiteCommand
        Dim tableFieldCollection As DataTableCollection
        Dim dataTable As New DataTable
        Dim dataSet As DataSet
        Dim insertValues As New List(Of String)

        Try
            Dim strInsert As String = "INSERT INTO " & TableName
            Dim strFields As String = " ("
            Dim strValues As String = " VALUES( "

            ' Open Connection
            Dim ConnQ As New SQLiteConnection(ConnStr)
            ConnQ.Open()
            ' Make a temporary command object to fill
            sqlCommand = ConnQ.CreateCommand
            ' The SELECT * is used only for its column list, though Fill loads every row of the
            ' table into the DataSet.
            sqlCommand.CommandText = "SELECT * FROM " & TableName ' Provides a Schema
            ' Set fields into temporary command object
            Dim dataAdapter As SQLiteDataAdapter
            dataAdapter = New SQLiteDataAdapter(sqlCommand.CommandText, ConnQ)
            ' Fill up the scheme
            dataSet = New DataSet
            dataAdapter.Fill(dataSet, TableName)


            tableFieldCollection = dataSet.Tables

            For Each item In tableFieldCollection(0).Columns
                Select Case sumTableFields
                    ' Index 0 adds nothing, so the first column is left out of the statement and
                    ' the database supplies its value.
                    Case = 0
                    Case = 1
                        strFields = strFields & item.ColumnName
                        strValues = strValues & "@p" & sumTableFields
                        ' Index 1 reads strValueArray(0) without a bound check, so an empty array
                        ' throws here and ends in the message box.
                        insertValues.Add(If(strValueArray(sumTableFields - 1), ""))
                    Case Else
                        strFields = strFields & "," & item.ColumnName
                        strValues = strValues & ",@p" & sumTableFields
                        ' Columns beyond the supplied values are filled with the "-x-" marker
                        ' rather than left out of the statement.
                        If sumTableFields > iLast + 1 Then
                            insertValues.Add("-x-")
                        Else
                            insertValues.Add(If(strValueArray(sumTableFields - 1), ""))
                        End If
                End Select
                sumTableFields += 1
            Next
            InsertInTable = sumTableFields
            ConnQ.Close()
            If ConnQ IsNot Nothing Then
                If ConnQ.State = ConnectionState.Open Then
                    ConnQ.Close()
                End If
            End If

            strFields = strFields & ")"
            strValues = strValues & ")"
            strInsert = strInsert & strFields & strValues

            Dim Conn As New SQLiteConnection(ConnStr)
            Conn.Open()
            ' Make a temporary command object to fill
            sqlCommand = Conn.CreateCommand
            sqlCommand.CommandText = strInsert
            ' Parameter names @p1, @p2 and so on follow list order, matching the names written
            ' into strValues by the loop above.
            For p As Integer = 0 To insertValues.Count - 1
                sqlCommand.Parameters.AddWithValue("@p" & (p + 1), insertValues(p))
            Next
            InsertInTable = 0
            InsertInTable = CLng(sqlCommand.ExecuteNonQuery)
            Conn.Close()
            If Conn IsNot Nothing Then
                If Conn.State = ConnectionState.Open Then
                    Conn.Close()
                End If
                Conn = Nothing
            End If
        Catch ex As Exception
            MessageBox.Show("InsertInTable " & ex.Message & vbCrLf)
        End Try
    End Function

    ''' <summary>
    ''' Sets one text column in the row whose ID column equals IdUpd and returns the changed-row
    ''' count. The key column is fixed as ID and the key is written into the SQL as a number; only
    ''' the text goes in as a parameter.
    ''' </summary>
    Private Function TextUpdateId(ConnStr As String, Tabele As String, IdUpd As Long, FieldName As String,
                                  FieldText As String) As Long
        Dim myConn = New SQLiteConnection(ConnStr)
        Dim myCommand As SQLiteCommand = myConn.CreateCommand
        myCommand.CommandText = ""
        myConn.Open()
        myCommand = myConn.CreateCommand
        TextUpdateId = 0
        myCommand.CommandText = " UPDATE " & Tabele & " SET " & FieldName & " = @FieldText WHERE ID = " & IdUpd & ";"
        myCommand.Parameters.AddWithValue("@FieldText", If(FieldText, ""))
        Try
            TextUpdateId = CLng(myCommand.ExecuteNonQuery)
            myConn.Close()
            If myConn IsNot Nothing Then
                If myConn.State = ConnectionState.Open Then
                    myConn.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("TextUpdateId", ex.Message)
        End Try
    End Function

    ''' <summary>
    ''' Returns the Field value of every matching row, ordered by the Sort text, one array slot per
    ''' row, with NULL cells turned into ".". With no rows the array keeps its single initial slot,
    ''' which holds Nothing; on an exception the function returns Nothing.
    ''' </summary>
    Private Function ArrayFillAlles(ConnStr As String, Tabele As String, Field As String, FieldA As String,
                                    FieldFilterA As String, FieldB As String, FieldFilterB As String,
                                    Sort As String) As String()
        Dim arrHelp(0) As String

        Dim myCommand As SQLiteCommand
        Dim myReader As SQLiteDataReader
        Dim i As Integer = 0

        Dim myConn = New SQLiteConnection(ConnStr)
        myCommand = myConn.CreateCommand
        myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA And " &
                                FieldB & " = @FilterB ORDER by " & Sort & ";"
        ' Both fields "-x-" removes the WHERE clause, and only FieldB "-x-" keeps the FieldA
        ' filter. FieldA "-x-" with FieldB set keeps the two-filter default.
        If FieldA = "-x-" And FieldB = "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " ORDER by " & Sort & ";"
        End If
        If FieldA <> "-x-" And FieldB = "-x-" Then
            myCommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA &
                                    " = @FilterA ORDER by " & Sort & ";"
        End If
        myCommand.Parameters.AddWithValue("@FilterA", If(FieldFilterA, ""))
        myCommand.Parameters.AddWithValue("@FilterB", If(FieldFilterB, ""))
        Try
            myConn.Open()
            myReader = myCommand.ExecuteReader()
            While myReader.Read
                ' The array grows by one slot per row, so each row copies the existing contents.
                ReDim Preserve arrHelp(i)
                If IsDBNull(myReader(Field)) Then
                    arrHelp(i) = "."
                Else
                    arrHelp(i) = CStr(myReader(Field))
                End If
                i += 1
            End While
            myReader.Close()
            myConn.Close()
            myReader = Nothing
            If myConn.State = ConnectionState.Open Then
                myConn.Close()
            End If
            Return arrHelp
        Catch ex As Exception
            MessageBox.Show("ArrayFillAlles: " & ex.Message)
        End Try
    End Function

#End Region


    ''' <summary>
    ''' Flips the double-clicked text box between "Yes" and "No", and any other text becomes "No".
    ''' The box is found again by the sender's late-bound Name inside the FlpMakroKette panel under
    ''' flpNestSw, so the first control with that name is the one changed. A missing panel or name
    ''' makes the (0) index throw IndexOutOfRangeException.
    ''' </summary>
    Private Sub YesNoDblClick(sender As Object, e As EventArgs)
        Dim BoxName As String = sender.name
        Dim FlpMakroKette As FlowLayoutPanel = CType(flpNestSw.Controls.Find("FlpMakroKette", True)(0), FlowLayoutPanel)
        Dim BoxClicked As TextBox = CType(FlpMakroKette.Controls.Find(BoxName, True)(0), TextBox)
        Select Case BoxClicked.Text
            Case "Yes"
                BoxClicked.Text = "No"
            Case "No"
                BoxClicked.Text = "Yes"
            Case Else
                BoxClicked.Text = "No"
        End Select
    End Sub

    ''' <summary>
    ''' Uses the same lookup as YesNoDblClick but flips between "True" and "False"; any other text
    ''' becomes "False".
    ''' </summary>
    Private Sub TrueFalseDblClick(sender As Object, e As EventArgs)
        Dim BoxName As String = sender.name
        Dim FlpMakroKette As FlowLayoutPanel = CType(flpNestSw.Controls.Find("FlpMakroKette", True)(0), FlowLayoutPanel)
        Dim BoxClicked As TextBox = CType(FlpMakroKette.Controls.Find(BoxName, True)(0), TextBox)
        Select Case BoxClicked.Text
            Case "True"
                BoxClicked.Text = "False"
            Case "False"
                BoxClicked.Text = "True"
            Case Else
                BoxClicked.Text = "False"
        End Select
    End Sub

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' Finally runs the base Dispose even if disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.MenuStripMakroKette = New System.Windows.Forms.MenuStrip()
        Me.TsmMakro = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmSldPrt = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmSldAsm = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmSldDrw = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmAnsicht = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmBasicMakros = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsmEinstellungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsddMeineEinstellungen = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsddBlattFormate = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsddStuecklisteVorlage = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsddEigTblA = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsddEigTblB = New System.Windows.Forms.ToolStripMenuItem()
        Me.TsddEigTblC = New System.Windows.Forms.ToolStripMenuItem()
        Me.flpNestSw = New System.Windows.Forms.FlowLayoutPanel()
        Me.ContextMenuMakroKette = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ContextMenuStripTree = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MenuStripMakroKette.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStripMakroKette
        '
        Me.MenuStripMakroKette.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStripMakroKette.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsmMakro, Me.TsmSldPrt, Me.TsmSldAsm, Me.TsmSldDrw, Me.TsmAnsicht, Me.TsmBasicMakros, Me.TsmEinstellungen})
        Me.MenuStripMakroKette.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMakroKette.Name = "MenuStripMakroKette"
        Me.MenuStripMakroKette.Size = New System.Drawing.Size(2459, 24)
        Me.MenuStripMakroKette.TabIndex = 0
        Me.MenuStripMakroKette.Text = "MenuStripMakroKette"
        '
        'TsmMakro
        '
        Me.TsmMakro.Name = "TsmMakro"
        Me.TsmMakro.Size = New System.Drawing.Size(81, 20)
        Me.TsmMakro.Text = "Makros Alle"
        '
        'TsmSldPrt
        '
        Me.TsmSldPrt.Name = "TsmSldPrt"
        Me.TsmSldPrt.Size = New System.Drawing.Size(50, 20)
        Me.TsmSldPrt.Text = "SldPrt"
        '
        'TsmSldAsm
        '
        Me.TsmSldAsm.Name = "TsmSldAsm"
        Me.TsmSldAsm.Size = New System.Drawing.Size(59, 20)
        Me.TsmSldAsm.Text = "SplAsm"
        '
        'TsmSldDrw
        '
        Me.TsmSldDrw.Name = "TsmSldDrw"
        Me.TsmSldDrw.Size = New System.Drawing.Size(56, 20)
        Me.TsmSldDrw.Text = "SldDrw"
        '
        'TsmAnsicht
        '
        Me.TsmAnsicht.Name = "TsmAnsicht"
        Me.TsmAnsicht.Size = New System.Drawing.Size(111, 20)
        Me.TsmAnsicht.Text = "Grosse 1920x1080"
        '
        'TsmBasicMakros
        '
        Me.TsmBasicMakros.Name = "TsmBasicMakros"
        Me.TsmBasicMakros.Size = New System.Drawing.Size(138, 20)
        Me.TsmBasicMakros.Text = "Grundmakros Erstellen"
        '
        'TsmEinstellungen
        '
        Me.TsmEinstellungen.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TsddMeineEinstellungen, Me.TsddBlattFormate, Me.TsddStuecklisteVorlage, Me.TsddEigTblA, Me.TsddEigTblB, Me.TsddEigTblC})
        Me.TsmEinstellungen.Name = "TsmEinstellungen"
        Me.TsmEinstellungen.Size = New System.Drawing.Size(90, 20)
        Me.TsmEinstellungen.Text = "Einstellungen"
        '
        'TsddMeineEinstellungen
        '
        Me.TsddMeineEinstellungen.Name = "TsddMeineEinstellungen"
        Me.TsddMeineEinstellungen.Size = New System.Drawing.Size(198, 22)
        Me.TsddMeineEinstellungen.Text = "Meine Einstellungen"
        '
        'TsddBlattFormate
        '
        Me.TsddBlattFormate.Name = "TsddBlattFormate"
        Me.TsddBlattFormate.Size = New System.Drawing.Size(198, 22)
        Me.TsddBlattFormate.Text = "Blatt Formate"
        '
        'TsddStuecklisteVorlage
        '
        Me.TsddStuecklisteVorlage.Name = "TsddStuecklisteVorlage"
        Me.TsddStuecklisteVorlage.Size = New System.Drawing.Size(198, 22)
        Me.TsddStuecklisteVorlage.Text = "Stückliste Vorlage"
        '
        'TsddEigTblA
        '
        Me.TsddEigTblA.Name = "TsddEigTblA"
        Me.TsddEigTblA.Size = New System.Drawing.Size(198, 22)
        Me.TsddEigTblA.Text = "Eigenschaften Tabelle A"
        '
        'TsddEigTblB
        '
        Me.TsddEigTblB.Name = "TsddEigTblB"
        Me.TsddEigTblB.Size = New System.Drawing.Size(198, 22)
        Me.TsddEigTblB.Text = "Eigenschaften Tabelle B"
        '
        'TsddEigTblC
        '
        Me.TsddEigTblC.Name = "TsddEigTblC"
        Me.TsddEigTblC.Size = New System.Drawing.Size(198, 22)
        Me.TsddEigTblC.Text = "Eigenschaften Tabelle C"
        '
        'flpNestSw
        '
        Me.flpNestSw.AccessibleName = "flpNestSwAcName"
        Me.flpNestSw.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpNestSw.Dock = System.Windows.Forms.DockStyle.Fill
        Me.flpNestSw.Location = New System.Drawing.Point(0, 24)
        Me.flpNestSw.Margin = New System.Windows.Forms.Padding(4)
        Me.flpNestSw.Name = "flpNestSw"
        Me.flpNestSw.Size = New System.Drawing.Size(2459, 932)
        Me.flpNestSw.TabIndex = 1
        '
        'ContextMenuMakroKette
        '
        Me.ContextMenuMakroKette.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuMakroKette.Name = "ContextMenuButton"
        Me.ContextMenuMakroKette.Size = New System.Drawing.Size(61, 4)
        '
        'ContextMenuStripTree
        '
        Me.ContextMenuStripTree.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStripTree.Name = "ContextMenuStripTree"
        Me.ContextMenuStripTree.Size = New System.Drawing.Size(61, 4)
        '
        'FormNest01
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(2459, 956)
        Me.Controls.Add(Me.flpNestSw)
        Me.Controls.Add(Me.MenuStripMakroKette)
        Me.MainMenuStrip = Me.MenuStripMakroKette
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "FormNest01"
        Me.KeyPreview = True
        Me.Text = "Nest01"
        Me.MenuStripMakroKette.ResumeLayout(False)
        Me.MenuStripMakroKette.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
