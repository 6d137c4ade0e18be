' Maintains the macro chains stored in SQLite: tblMakroKette, their commands in
' tblMakroKetteCommand, and the command entries in tblMakroKetteCommandEnum. These are shown in
' the TreeViewMKPub tree with a right-click menu. TreeViewMouseDown sorts the selected node into
' chain, command or entry and fills ContextMenuStripTree to match.
' ContextMenuStripTree_ItemClicked routes the picked item to a copy, a delete, a command-entry
' form, or an expand/collapse action. Copy and delete rebuild the tree through MakroKetteEin
' afterwards. The methods share the fields ConnString, BenutzerName and MakroKetteNamePub, and the
' lstNestSw log.
Imports Devart.Data.SQLite
Imports SolidWorks.Interop.sldworks
Imports System.Data

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits Form

#Region "fields"

#Region "LstBoxes"

#End Region 'LstBoxes

#End Region 'fields

#Region "Tree View"

    ''' <summary>
    ''' Deletes one chain after a Yes/No/Cancel prompt. Each result of the three deletes is written
    ''' to lstNestSw. Entries go first, then commands, then the chain row.
    ''' </summary>
    Private Sub MakroKetteDelete(ByVal MakroKetteName As String, ByVal Id As Long)
        Try
            Select Case MsgBox("MakroKette: " & MakroKetteName & vbCrLf & "MakroKetteText: ",
                                          MsgBoxStyle.YesNoCancel, "Löschen? ")
                Case MsgBoxResult.Yes

                    ' Clearing lstNestSw here means it holds only this delete's results.
                    lstNestSw.Items.Clear()
                    ' Command entries are keyed as chain name, "÷", command, "÷", command id.
                    ' Matching on the chain name plus "÷" keeps a chain named "MakroKette 1" from
                    ' reaching into the keys of "MakroKette 12".
                    lstNestSw.Items.Add("Gelöscht from tblMakroKetteCommandEnum :  " _
                                      & DeleteFromTableLike("tblMakroKetteCommandEnum", "MaccComm", MakroKetteName & "÷", ConnString))
                    lstNestSw.Items.Add("Gelöscht from tblMakroKetteCommand :  " _
                                      & DeleteFromTable("tblMakroKetteCommand", "MakroKetteName", MakroKetteName, ConnString))
                    lstNestSw.Items.Add("Gelöscht from tblMakroKette :  " _
                                      & DeleteFromTable("tblMakroKette", "MakroKetteName", MakroKetteName, ConnString))

                    lstNestSw.Items.Add("  ")

                    ' Scrolls the log to the blank spacer line that was just added.
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                ' Cancel and No leave the database and the tree untouched and return before the
                ' refresh below.
                Case MsgBoxResult.Cancel

                    lstNestSw.Items.Add("Keine Änderungen!")
                    Cursor = Cursors.Default
                    Exit Sub

                Case MsgBoxResult.No

                    lstNestSw.Items.Add("Keine Änderungen!")
                    Cursor = Cursors.Default
                    Exit Sub
            End Select
            ' Runs only after Yes, so the tree reloads without the deleted chain.
            MakroKetteEin("TsmMakro")

            Cursor = Cursors.Default
        Catch ex As Exception
            MessageBox.Show("MakroKetteDelete: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Copies the chain row Id, with its commands and their entries, into a new chain named
    ''' "MakroKette " plus the new row's ID.
    ''' </summary>
    Private Sub MakroKetteCopy(ByVal strMakroKetteNameAlt As String, ByVal Id As Long)
        Try
            ' MakroKetteId ist die alte Id und bleibt artgleich
            Cursor = Cursors.WaitCursor

            ' The copied text gets " Copy" plus the source id, so a source row 5 with text
            ' "Bohren" becomes "Bohren Copy5".
            Dim strMakroKetteText As String = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "MakroKetteText") & " Copy" & Id
            Dim strSldPrt As String = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "SldPrt")
            Dim strSldAsm As String = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "SldAsm")
            Dim strSldDrw As String = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "SldDrw")
            Dim strArrKette(0) As String

            ' The new row is first inserted with BenutzerName as its name. The lookup below finds
            ' it by that name, and the row is then renamed.
            strArrKette(0) = BenutzerName
            InsertInTable(ConnString, "tblMakroKette", strArrKette)

            Dim lngNewId As Long = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", BenutzerName, "-x-", "-x-", "ID")
            MakroKetteNamePub = "MakroKette " & lngNewId

            TextUpdateId(ConnString, "tblMakroKette", lngNewId, "MakroKetteName", MakroKetteNamePub)
            TextUpdateId(ConnString, "tblMakroKette", lngNewId, "MakroKetteText", strMakroKetteText)
            TextUpdateId(ConnString, "tblMakroKette", lngNewId, "SldPrt", strSldPrt)
            TextUpdateId(ConnString, "tblMakroKette", lngNewId, "SldAsm", strSldAsm)
            TextUpdateId(ConnString, "tblMakroKette", lngNewId, "SldDrw", strSldDrw)
            ' Resets the usage count, so the copy starts unused.
            TextUpdateId(ConnString, "tblMakroKette", lngNewId, "Nutzung", 0)

            ' All four arrays are read with the same filter and the same arguments, and the loop
            ' indexes them together. It relies on index i naming the same command row in each.
            Dim lngArrId As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "ID", "MakroKetteName", strMakroKetteNameAlt, "-x-", "-x-", "ID")
            Dim strArrCommName As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "CommandName", "MakroKetteName", strMakroKetteNameAlt, "-x-", "-x-", "ID")
            Dim strArrMaccCom As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "MacCom", "MakroKetteName", strMakroKetteNameAlt, "-x-", "-x-", "ID")
            Dim strArrSort As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "Sort", "MakroKetteName", strMakroKetteNameAlt, "-x-", "-x-", "ID")

            Dim sqlConn As SQLiteConnection = New SQLiteConnection(ConnString)
            sqlConn.Open()

            Dim cmd As SQLiteCommand = sqlConn.CreateCommand()

            Dim strArrCom(3) As String
            Dim strArr() As String

            ' --------------------------------- for each if lngId
            For i = 0 To lngArrId.GetUpperBound(0)
                ' strArr grows by one slot per command, keeping the new key of each copied
                ' command.
                ReDim Preserve strArr(i)
                strArrCom(0) = MakroKetteNamePub
                strArrCom(1) = strArrCommName(i)
                ' This provisional MacCom ends in BenutzerName instead of an id. It only serves to
                ' find the row that was just inserted, before its real ID is known.
                strArrCom(2) = MakroKetteNamePub & "÷" & strArrCommName(i) & "÷" & BenutzerName
                strArrCom(3) = strArrSort(i)

                InsertInTable(ConnString, "tblMakroKetteCommand", strArrCom)

                lngNewId = WertLongAuslesen(ConnString, "tblMakroKetteCommand", "MacCom", strArrCom(2), "-x-", "-x-", "ID")

                ' Final key, for example: chain 9 and new command id 40 give "MakroKette
                ' 9÷Extrude÷40". Note that lngNewId now holds the command id, no longer the chain
                ' id.
                strArr(i) = MakroKetteNamePub & "÷" & strArrCommName(i) & "÷" & lngNewId

                TextUpdateId(ConnString, "tblMakroKetteCommand", lngNewId, "MacCom", strArr(i))
                ' just one copy of records is done in tblMakroKetteCommandEnum
                cmd.CommandText = "CREATE TEMPORARY TABLE temp_table As SELECT * FROM 'tblMakroKetteCommandEnum' " _
                                 & "WHERE MaccComm ='" & Replace(strArrMaccCom(i), "'", "''") & "';"
                ' Single quotes are doubled so that keys containing apostrophes stay valid SQL
                ' string literals.
                cmd.ExecuteNonQuery()

                ' Swaps the old command key for the new one in each staged entry. An entry keyed
                ' "MakroKette 5÷Extrude÷12" becomes "MakroKette 9÷Extrude÷40".
                cmd.CommandText = "UPDATE temp_table SET MaccComm = REPLACE (MaccComm, '" & Replace(strArrMaccCom(i), "'", "''") _
                                 & "','" & Replace(strArr(i), "'", "''") & "');"
                cmd.ExecuteNonQuery()

                ' Setting ID to NULL lets the INSERT below assign fresh IDs instead of clashing
                ' with the source rows.
                cmd.CommandText = "UPDATE temp_table SET ID = NULL ;"
                cmd.ExecuteNonQuery()

                cmd.CommandText = "INSERT INTO 'tblMakroKetteCommandEnum' SELECT * FROM temp_table;"
                cmd.ExecuteNonQuery()

                ' The temp table is dropped on every pass, so the next command's CREATE TEMPORARY
                ' TABLE can reuse the name.
                cmd.CommandText = "DROP TABLE temp_table;"
                cmd.ExecuteNonQuery()
            Next

            sqlConn.Close()
            If Not sqlConn Is Nothing Then
                If sqlConn.State = ConnectionState.Open Then
                    sqlConn.Close()
                End If
            End If

            ' Reloads the tree so the new chain appears.
            MakroKetteEin("TsmMakro")

            Cursor = Cursors.Default
        Catch ex As Exception
            Cursor = Cursors.Default
            MessageBox.Show("MakroKetteCopy: " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Builds the context menu on a right click. It goes by the node currently selected, not
    ''' necessarily the node under the pointer.
    ''' </summary>
    Private Sub TreeViewMouseDown(ByVal sender As Object, ByVal e As MouseEventArgs)
        Try
            ' Comparing to Nothing means comparing to 0, so any click count above zero passes.
            If e.Clicks <> Nothing Then
                If e.Button = MouseButtons.Right And Not IsNothing(TreeViewMKPub.SelectedNode) Then
                    Dim arr() As String = TreeViewMKPub.SelectedNode.Text.Split("÷"c)

                    Dim strKlickType As String

                    ' A dot in the first ÷-separated part marks a command entry. Otherwise the
                    ' node counts as a command.
                    If InStr(arr(0), ".") > 0 Then
                        strKlickType = "BefehlEnum"

                    Else
                        strKlickType = "Befehl"
                    End If
                    ' "MakroKette" is 10 characters long. A second part that starts with it marks
                    ' a chain node and overrides the two cases above.
                    If "MakroKette" = Microsoft.VisualBasic.Left(arr(1), 10) Then
                        strKlickType = "MakroKette"
                    End If

                    ContextMenuStripTree.Show(Cursor.Position)
                    ' The items are rebuilt on every right click, so only the actions for the
                    ' current node kind are offered.
                    ContextMenuStripTree.Items.Clear()
                    Select Case strKlickType
                        Case "MakroKette"
                            ContextMenuStripTree.Items.Add("MakroKette duplizieren")
                            ContextMenuStripTree.Items.Add("MakroKette löschen")
                            ContextMenuStripTree.Items.Add("Befehl einfügen")
                            ContextMenuStripTree.Items.Add("Expand MakroKette")
                            ContextMenuStripTree.Items.Add("Expand Alles")

                        Case "Befehl"
                            ContextMenuStripTree.Items.Add("Befehl duplizieren")
                            ContextMenuStripTree.Items.Add("Befehl löschen")
                            ContextMenuStripTree.Items.Add("Expand Befehl")
                            ContextMenuStripTree.Items.Add("Expand Alles")

                        Case "BefehlEnum"
                            ContextMenuStripTree.Items.Add("Schrumpfen")
                            ContextMenuStripTree.Items.Add("Schrumpfen Alles")
                    End Select
                End If
            End If
        Catch ex As Exception
            MessageBox.Show("TreViewMouseDown:  " & ex.Message)
            Cursor = Cursors.Default
        End Try
    End Sub

#End Region 'Tree View

#Region "ContextMenuStripTree ItemClicked"

    ''' <summary>
    ''' Runs the action picked in the tree menu on the node that was selected when the menu was
    ''' built.
    ''' </summary>
    Private Sub ContextMenuStripTree_ItemClicked(ByVal sender As Object, ByVal e As ToolStripItemClickedEventArgs) Handles ContextMenuStripTree.ItemClicked
        Cursor = Cursors.WaitCursor
        Dim strControlNameParent As String = ContextMenuStripTree.Text
        Dim strClickedItem As String = e.ClickedItem.ToString()
        Dim strNode As String = TreeViewMKPub.SelectedNode.Text
        Dim arr() As String = strNode.Split("÷"c)

        ' ------------------------------- first Trim  all array elements
        Dim i As Integer, lngId As Integer, strMakroKetteName, strMakroKetteNameNew As String
        ' The node text often has spaces around the ÷ separators. Trimming lets arr(1) be compared
        ' and looked up as a bare name.
        For i = 0 To arr.GetUpperBound(0)
            arr(i) = Trim(arr(i))
        Next
        Try
            Select Case strClickedItem

                Case "MakroKette duplizieren"
                    strMakroKetteName = arr(1)
                    ' The copy source comes from MakroKetteNamePub, the current chain, not from
                    ' the node text in arr(1).
                    lngId = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteNamePub, "-x-", "-x-", "ID")
                    MakroKetteCopy(MakroKetteNamePub, lngId)


                Case "MakroKette löschen"
                    strMakroKetteNameNew = arr(1)
                    Dim intId As Integer = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName",
                                                            strMakroKetteNameNew, "-x-", "-x-", "ID")
                    ' Accepts the node only if its name ends in its own ID. "MakroKette 9" with ID
                    ' 9 compares Right(name, 1) = "9" to 9 and passes, while a command name does
                    ' not.
                    If intId = Microsoft.VisualBasic.Right(strMakroKetteNameNew, Len(CStr(intId))) Then
                        MakroKetteDelete(strMakroKetteNameNew, intId)
                    Else
                        MessageBox.Show("Keine MakroKette ausgewählt!!!")
                    End If

                Case "Befehl einfügen"
                    ' Find searches nested controls and takes the first match. The panel is
                    ' emptied and rebuilt as an entry form for a new command.
                    Dim flpParent As FlowLayoutPanel = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
                    flpParent.Controls.Clear()

                    ' add Labels, LstBoxes, TextBoxes Button
                    AddLabelflpButt(flpParent, "LblID", "ID", CLng(flpParent.Width / 5 - 10), 30, Color.White, "-x-")
                    ' Labels take one fifth of the panel width and inputs four fifths, minus
                    ' margins. A 500-pixel panel gives 90-pixel labels and 380-pixel boxes.
                    AddTextBoxflpButt(flpParent, "ID", "0", CLng(flpParent.Width / 5 * 4 - 20), 30,
                                      Color.WhiteSmoke, True, "-x-")

                    AddLabelflpButt(flpParent, "LblMakroKetteName", "MakroKetteName", CLng(flpParent.Width / 5 - 10), 30,
                                    Color.White, "-x-")
                    AddTextBoxflpButt(flpParent, "MakroKetteName", MakroKetteNamePub, CLng(flpParent.Width / 5 * 4 - 20), 30,
                                      Color.WhiteSmoke, True, "-x-")

                    AddLabelflpButt(flpParent, "LblCommandName", "Befehle: (Dbl Click)", CLng(flpParent.Width / 5 - 10), 30,
                                    Color.White, "-x-")
                    ' The list box offers CommandNameArr. Its name "LstBoxDblClick" ties a double
                    ' click to adding the chosen command.
                    AddLstBoxflpButt(flpParent, "LstBefehls", "LstBefehls", CLng(flpParent.Width / 5 * 4 - 20),
                                     CLng(flpParent.Height * 0.9), Color.White, True, "LstBoxDblClick", CommandNameArr)

                Case "Expand MakroKette"
                    ' Expands only the tree's top node, which is the chain currently loaded.
                    TreeViewMKPub.TopNode.Expand()

                Case "Expand Alles"
                    TreeViewMKPub.ExpandAll()

                Case "Befehl duplizieren"

                    ' Just Place holder !!!!
                    MessageBox.Show("Noch nicht!!!")

                Case "Befehl löschen"

                    ' Reads the command's ID and entry key from text boxes already shown in
                    ' FlpMakroKette. If one of them is missing, Find(...)(0) throws and the Catch
                    ' reports it.
                    Dim flpParent As FlowLayoutPanel = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
                    Dim txtb As TextBox = flpParent.Controls.Find("ID", True)(0)
                    Dim lngBefehlId As Long = CLng(txtb.Text)
                    Dim txtbName As TextBox = flpParent.Controls.Find("BefehlName", True)(0)
                    Dim strName As String = txtbName.Text
                    Dim txtbMaCcomId As TextBox = flpParent.Controls.Find("MaccCommId", True)(0)
                    Dim strMaCcomId As String = txtbMaCcomId.Text
                    ' The command's entries are removed before the command row itself. Both tables
                    ' are keyed by values taken from the form.
                    DeleteFromTable("tblMakroKetteCommandEnum", "MaccComm", strMaCcomId, ConnString)
                    DeleteFromTableId("tblMakroKetteCommand", "ID", lngBefehlId, ConnString)
                    ' Rebuilds the tree for the current chain, so the deleted command disappears.
                    MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)
                    TreeViewMKPub.TopNode.Expand()

                Case "Expand Befehl"
                    TreeViewMKPub.SelectedNode.Expand()

                Case "Schrumpfen"
                    TreeViewMKPub.SelectedNode.Collapse()

                Case "Schrumpfen Alles"
                    TreeViewMKPub.CollapseAll()

            End Select
        Catch ex As Exception
            MessageBox.Show("ContextMenuStripTree_ItemClicked:  " & ex.Message)
        End Try
        ' Sits outside the Try, so the wait cursor from the start is reset on every path,
        ' including errors.
        Cursor = Cursors.Default
    End Sub

#End Region 'ContextMenuStripTree ItemClicked

End Class 'MakroBox01
End Namespace
