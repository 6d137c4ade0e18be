' Handles the context menus for macro chains kept in three SQLite tables: a chain row in
' tblMakroKette, its command rows in tblMakroKetteCommand, and value rows in
' tblMakroKetteCommandEnum that point back to their command through the text key
' chain÷command÷commandID. New chain and command rows are created by inserting a placeholder,
' reading back its ID through that placeholder and then updating the real columns, so the ID can
' be written into names and keys. TreeViewMouseDown builds a menu from the selected tree node, and
' ContextMenuStripTree_ItemClicked acts on the choice. Chain copy and delete reload the chain menu
' through MakroKetteEin, while command changes redraw the tree through MakroKetteTreeView.
' MakroKetteNamePub holds the current chain name shared by these routines.
Imports System.Data.SQLite

Namespace NestSw
    Partial Public Class FormNest01
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Adds one command to the chain MakroKetteName and stores its values. Each ArEnum entry
        ''' must hold three ÷-separated parts, which are written with the command key into
        ''' tblMakroKetteCommandEnum. ArEnumWert is only checked for Nothing together with ArEnum.
        ''' </summary>
        Private Sub BefehlInsert(MakroKetteName As String, CommandName As String, ArEnum As Array, ArEnumWert As Array, arTyp As Array)
            Me.Cursor = Cursors.WaitCursor
            Dim Werte(0) As String
            Dim IdString As String
            ' Temporary lookup key made of the user name plus hour, minute and second without
            ' padding. For example, user "ab" at 9:05:07 gives "ab957". It is distinct only per
            ' user and second.
            IdString = BenutzerName & Now.Hour & Now.Minute & Now.Second
            Try

                Werte(0) = IdString
                InsertInTable(ConnString, "tblMakroKetteCommand", Werte)
                Dim Id As Long
                ' The lookup searches MakroKetteName for the temporary key, so the placeholder
                ' value is expected in that column of the freshly inserted row.
                Id = WertLongAuslesen(ConnString, "tblMakroKetteCommand", "MakroKetteName", IdString, "-x-", "-x-", "ID")
                Dim MakroKetteCommand As String
                ' Command key such as "MakroKette 9÷Cmd÷52". Value rows and MakroKetteCopy find
                ' their command through it.
                MakroKetteCommand = MakroKetteName & "÷" & CommandName & "÷" & Id
                TextUpdateId(ConnString, "tblMakroKetteCommand", Id, "MakroKetteName", MakroKetteName)
                TextUpdateId(ConnString, "tblMakroKetteCommand", Id, "CommandName", CommandName)
                TextUpdateId(ConnString, "tblMakroKetteCommand", Id, "MacCom", MakroKetteCommand)
                Dim AnzahlBefehle As Array
                ' The count includes the new row, because its MakroKetteName was set just before.
                AnzahlBefehle = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "Sort", "MakroKetteName", MakroKetteName, "-x-", "-x-", "Sort")
                Dim Sort As String
                ' Sort moves in steps of five by position. With two existing commands, the new row
                ' makes three rows, so the upper bound is 2 and Sort is (2+1)*5 = 15.
                Sort = (AnzahlBefehle.GetUpperBound(0) + 1) * 5
                TextUpdateId(ConnString, "tblMakroKetteCommand", Id, "Sort", Sort)
                ReDim Werte(3)
                ' This check runs after the command row is written. On missing arrays the command
                ' stays in the table without values, and the tree is redrawn with the "-x-"
                ' arguments.
                If IsNothing(ArEnum) Or IsNothing(ArEnumWert) Then
                    MessageBox.Show("Arrays to Insert stimmen nicht!!!")
                    MakroKetteTreeView("-x-", "-x-")
                    Me.Cursor = Cursors.Default

                    Exit Sub
                End If
                Dim ArEnumArray() As String
                For z = 0 To ArEnum.GetUpperBound(0)
                    ' An entry with fewer than three parts raises an index error that the Catch
                    ' reports. Entries inserted before it stay in the table.
                    ArEnumArray = Split(ArEnum(z), "÷")
                    Werte(0) = MakroKetteCommand
                    Werte(1) = ArEnumArray(0)
                    Werte(2) = ArEnumArray(1)
                    Werte(3) = ArEnumArray(2)
                    InsertInTable(ConnString, "tblMakroKetteCommandEnum", Werte)

                Next

                ' Redraws for MakroKetteNamePub, not for the MakroKetteName parameter.
                MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)
                TreeViewMKPub.TopNode.ExpandAll()
                Me.Cursor = Cursors.Default

            Catch ex As Exception
                MessageBox.Show("MakroKetteName: " & ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' Dispatches on the clicked item's text, so the Case labels must match the menu texts
        ''' exactly.
        ''' </summary>
        Private Sub ContextMenuMakroKette_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuMakroKette.ItemClicked
            Me.Cursor = Cursors.WaitCursor
            Try
                Select Case e.ClickedItem.ToString
                    Case "Makro entfernen" 'aus Selectbox
                        Dim MakroInt As Integer
                        MakroInt = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteNamePub, "-x-", "-x-", "ID")
                        ' Accepts only a name ending in its own ID, as names made by
                        ' MakroKetteCopy do: "MakroKette 12" with ID 12 compares 12 with "12". The
                        ' string side is converted for the comparison, so a non-numeric tail
                        ' throws and is reported by the Catch.
                        If MakroInt = Microsoft.VisualBasic.Right(MakroKetteNamePub, Len(CStr(MakroInt))) Then
                            MakroKetteDelete(MakroKetteNamePub, MakroInt)
                        Else
                            MessageBox.Show("Kein MakroKette ausgewählt!!!")
                        End If
                    Case "Makro anpassen"
                        MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)
                    Case "Makro duplizieren" 'aus Selectbox
                        Dim MakroInt As Integer
                        MakroInt = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteNamePub, "-x-", "-x-", "ID")
                        ' Unlike removal, duplication runs without the name-ends-in-ID check.
                        MakroKetteCopy(MakroKetteNamePub, MakroInt)

                End Select
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                MessageBox.Show("ContextMenuMakroKette_ItemClicked: " & ex.Message)
            End Try

        End Sub
        Private Sub MakroKetteDelete(MakroKetteName As String, Id As Long)
            Try


                Dim Antwort As MsgBoxResult
                ' Style 3 gives Yes, No and Cancel buttons. Only Yes deletes anything.
                Antwort = MsgBox("MakroKette: " & MakroKetteName & vbCrLf &
                           "MakroKetteText: ", 3, "Löschen? ")
                Select Case Antwort
                    Case MsgBoxResult.Yes
                        lstNestSw.Items.Clear()
                        ' Deletes children before parents: first the value rows matched by the
                        ' chain name plus separator, then the command rows, then the chain row.
                        ' The trailing separator keeps "MakroKette 1" from also matching keys of
                        ' "MakroKette 12". Each returned count is logged.
                        lstNestSw.Items.Add("Gelöscht from tblMakroKetteCommandEnum :  " & DeleteFromTableLike("tblMakroKetteCommandEnum", "MaccComm", MakroKetteName & "÷", ConnString))
                        lstNestSw.Items.Add("Gelöscht from tblMakroKetteCommand :  " & DeleteFromTable("tblMakroKetteCommand", "MakroKetteName", MakroKetteName, ConnString))
                        lstNestSw.Items.Add("Gelöscht from tblMakroKette :  " & DeleteFromTable("tblMakroKette", "MakroKetteName", MakroKetteName, ConnString))
                        lstNestSw.Items.Add("  ")
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                    Case MsgBoxResult.Cancel
                        lstNestSw.Items.Add("Keine Änderungen!")
                        Me.Cursor = Cursors.Default

                        Exit Sub
                    Case MsgBoxResult.No
                        lstNestSw.Items.Add("Keine Änderungen!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                End Select
                ' Reached only after Yes, because No and Cancel exit earlier.
                MakroKetteEin("TsmMakro")
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                MessageBox.Show("MakroKetteDelete: " & ex.Message)
            End Try

        End Sub
        ''' <summary>
        ''' Copies a chain with its commands and their value rows. The copy is named "MakroKette "
        ''' plus its new ID, and that name becomes MakroKetteNamePub.
        ''' </summary>
        Private Sub MakroKetteCopy(strMakroKetteNameAlt As String, Id As Long)
            Dim dbAddNewB As SQLiteConnection = Nothing
            Try
                Me.Cursor = Cursors.WaitCursor
                Dim MakroKetteText As String
                ' For example, text "Nut" of ID 7 becomes "Nut Copy7".
                MakroKetteText = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "MakroKetteText") & " Copy" & Id
                Dim SldPrt As String
                SldPrt = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "SldPrt")
                Dim SldAsm As String
                SldAsm = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "SldAsm")

                Dim SldDrw As String
                SldDrw = WertStrAuslesenId(ConnString, "tblMakroKette", Id, "SldDrw")
                Dim Werte(0) As String
                Werte(0) = BenutzerName
                ' The placeholder chain row is found by the user name and renamed at once, so a
                ' later copy finds only its own placeholder.
                InsertInTable(ConnString, "tblMakroKette", Werte)
                Id = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", BenutzerName, "-x-", "-x-", "ID")
                MakroKetteNamePub = "MakroKette " & Id
                TextUpdateId(ConnString, "tblMakroKette", Id, "MakroKetteName", MakroKetteNamePub)
                TextUpdateId(ConnString, "tblMakroKette", Id, "MakroKetteText", MakroKetteText)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldPrt", SldPrt)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldAsm", SldAsm)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldDrw", SldDrw)
                ' Resets the usage counter for the copy.
                TextUpdateId(ConnString, "tblMakroKette", Id, "Nutzung", 0)
                Dim ArId As Array
                ' All four arrays are ordered by ID, so index i refers to the same source command
                ' in each one.
                ArId = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "ID", "MakroKetteName", strMakroKetteNameAlt, "-x-", "-x-", "ID")
                Dim ArCommandName As Array
                ArCommandName = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "CommandName", "MakroKetteName", strMakroKetteNameAlt, "-x-", "-x-", "ID")
                Dim ArMacCom As Array
                ArMacCom = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "MacCom", "MakroKetteName", strMakroKetteNameAlt, "-x-", "-x-", "ID")
                Dim ArSort As Array
                ArSort = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "Sort", "MakroKetteName", strMakroKetteNameAlt, "-x-", "-x-", "ID")
                Dim dbAddNewCommandB2 As SQLiteCommand
                ' A separate connection is needed because a temporary table is visible only on the
                ' connection that created it. All five statements in the loop must share this
                ' connection.
                dbAddNewB = New SQLiteConnection(ConnString)
                dbAddNewB.Open()
                dbAddNewCommandB2 = dbAddNewB.CreateCommand()
                Dim NewMacCom() As String
                Dim WerteMk(3) As String
                For i = 0 To ArId.GetUpperBound(0)
                    ReDim Preserve NewMacCom(i)
                    WerteMk(0) = MakroKetteNamePub
                    WerteMk(1) = ArCommandName(i)
                    ' Placeholder key ending in the user name. It is replaced right after the
                    ' lookup, so a chain holding the same command twice still finds only the row
                    ' just inserted.
                    WerteMk(2) = MakroKetteNamePub & "÷" & ArCommandName(i) & "÷" & BenutzerName
                    WerteMk(3) = ArSort(i)
                    InsertInTable(ConnString, "tblMakroKetteCommand", WerteMk)
                    Id = WertLongAuslesen(ConnString, "tblMakroKetteCommand", "MacCom", WerteMk(2), "-x-", "-x-", "ID")

                    ' The final key uses the new command ID, for example "MakroKette 4÷Cmd÷31"
                    ' becomes "MakroKette 9÷Cmd÷52".
                    NewMacCom(i) = MakroKetteNamePub & "÷" & ArCommandName(i) & "÷" & Id
                    TextUpdateId(ConnString, "tblMakroKetteCommand", Id, "MacCom", NewMacCom(i))
                    dbAddNewCommandB2.Parameters.Clear()
                    dbAddNewCommandB2.Parameters.AddWithValue("@MacComAlt", ArMacCom(i))
                    dbAddNewCommandB2.Parameters.AddWithValue("@MacComNeu", NewMacCom(i))
                    ' Copies the value rows of the old command into a scratch table.
                    dbAddNewCommandB2.CommandText = ("CREATE TEMPORARY TABLE temp_table As SELECT * FROM 'tblMakroKetteCommandEnum' WHERE MaccComm = @MacComAlt;")
                    dbAddNewCommandB2.ExecuteNonQuery()
                    ' Swaps the old command key for the new one inside MaccComm.
                    dbAddNewCommandB2.CommandText = ("UPDATE temp_table SET MaccComm = REPLACE (MaccComm, @MacComAlt, @MacComNeu);")
                    dbAddNewCommandB2.ExecuteNonQuery()
                    ' The remaining statements take no parameters.
                    dbAddNewCommandB2.Parameters.Clear()
                    ' Nulling ID lets the insert give the copies new IDs instead of reusing the
                    ' originals' IDs, assuming ID is the table's integer primary key.
                    dbAddNewCommandB2.CommandText = ("UPDATE temp_table SET ID = NULL ;")
                    dbAddNewCommandB2.ExecuteNonQuery()
                    dbAddNewCommandB2.CommandText = ("INSERT INTO 'tblMakroKetteCommandEnum' SELECT * FROM temp_table;")
                    dbAddNewCommandB2.ExecuteNonQuery()
                    ' The table is dropped on each pass, because the next CREATE with the same
                    ' name would otherwise fail.
                    dbAddNewCommandB2.CommandText = "DROP TABLE temp_table;"
                    dbAddNewCommandB2.ExecuteNonQuery()


                Next
                dbAddNewB.Close()
                If dbAddNewB IsNot Nothing Then
                    If dbAddNewB.State = ConnectionState.Open Then
                        dbAddNewB.Close()
                    End If
                End If
                MakroKetteEin("TsmMakro")
                Me.Cursor = Cursors.Default
            Catch ex As Exception
                ' Closing the connection here also discards a temp_table left by a pass that
                ' failed.
                If dbAddNewB IsNot Nothing Then dbAddNewB.Close()
                Me.Cursor = Cursors.Default
                MessageBox.Show("MakroKetteCopy: " & ex.Message)
            End Try

        End Sub
        'Ende Button  ContextMenu *****************************************

        Private Sub TreeViewMouseDown(sender As Object, e As MouseEventArgs)

            Try


                Dim CommandNameString As String
                ' Any nonzero click count counts as True.
                If e.Clicks Then
                    If e.Button = MouseButtons.Right And Not IsNothing(TreeViewMKPub.SelectedNode) Then


                        ' The menu follows the selected node, not the clicked position. A dot in
                        ' part 0 marks a value node, and a part 1 starting with "MakroKette" marks
                        ' a chain node, which overrides the other cases. A text without a
                        ' separator throws an index error that the Catch reports.
                        Dim TreeViewPfadArr() = TreeViewMKPub.SelectedNode.Text.Split("÷")
                        If InStr(TreeViewPfadArr(0), ".") > 0 Then
                            CommandNameString = "BefehlEnum"
                        Else
                            CommandNameString = "Befehl"
                        End If
                        If "MakroKette" = Microsoft.VisualBasic.Left(TreeViewPfadArr(1), 10) Then CommandNameString = "MakroKette"
                        ContextMenuStripTree.Show(Cursor.Position)
                        ContextMenuStripTree.Items.Clear()
                        ' These texts must match the Case labels in
                        ' ContextMenuStripTree_ItemClicked exactly.
                        Select Case CommandNameString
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
                            Case Else


                        End Select
                    End If
                    If e.Button = MouseButtons.Left Then

                    Else


                    End If


                End If

            Catch ex As Exception
                MessageBox.Show("TreViewMouseDown:  " & ex.Message)
                Me.Cursor = Cursors.Default
            End Try


        End Sub
        Private Sub ContextMenuStripTree_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuStripTree.ItemClicked
            Me.Cursor = Cursors.WaitCursor
            Dim CommandName, MakroCommandText As String
            CommandName = ContextMenuStripTree.AccessibleName
            MakroCommandText = ContextMenuStripTree.Text
            Dim EventName As String
            EventName = e.ClickedItem.ToString
            ' Parts are trimmed so that spaces around the separators do not enter the name lookups
            ' below.
            Dim strArr = TreeViewMKPub.SelectedNode.Text.Split("÷")
            For z = 0 To strArr.GetUpperBound(0)
                strArr(z) = Trim(strArr(z))
            Next

            Try
                Select Case EventName
                    Case "MakroKette duplizieren"
                        Dim MakroKetteName As String = strArr(1)
                        Dim MakroInt As Integer
                        MakroInt = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteName, "-x-", "-x-", "ID")
                        MakroKetteCopy(MakroKetteName, MakroInt)
                    Case "MakroKette löschen"
                        Dim MakroKetteName As String = strArr(1)
                        Dim MakroInt As Integer
                        MakroInt = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteName, "-x-", "-x-", "ID")
                        ' Same name-ends-in-ID check as in ContextMenuMakroKette_ItemClicked.
                        If MakroInt = Microsoft.VisualBasic.Right(MakroKetteName, Len(CStr(MakroInt))) Then
                            MakroKetteDelete(MakroKetteName, MakroInt)
                        Else
                            MessageBox.Show("Keine MakroKette ausgewählt!!!")

                        End If

                    Case "Befehl einfügen"
                        Dim flp As FlowLayoutPanel
                        ' Find(...)(0) throws if no FlpMakroKette panel exists, and the Catch
                        ' reports it.
                        flp = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
                        flp.Controls.Clear()
                        ' Each label takes a fifth of the width minus 10, and each field takes
                        ' four fifths minus 20. A 500-wide panel gives 90 and 380.
                        AddLabelflpButt(flp, "LblID", "ID", flp.Width / 5 - 10, 30, Color.White, "-x-")
                        AddTextBoxflpButt(flp, "ID", "0", flp.Width / 5 * 4 - 20, 30, Color.WhiteSmoke, True, "-x-")


                        AddLabelflpButt(flp, "LblMakroKetteName", "MakroKetteName", flp.Width / 5 - 10, 30, Color.White, "-x-")
                        AddTextBoxflpButt(flp, "MakroKetteName", MakroKetteNamePub, flp.Width / 5 * 4 - 20, 30, Color.WhiteSmoke, True, "-x-")
                        AddLabelflpButt(flp, "LblCommandName", "Befehle: (Dbl Click)", flp.Width / 5 - 10, 30, Color.White, "-x-")
                        ' The list holds CommandNameArr, and its label tells the user to
                        ' double-click an entry.
                        AddLstBoxflpButt(flp, "LstBefehls", "LstBefehls", flp.Width / 5 * 4 - 20, flp.Height * 0.9, Color.White, True, "LstBoxDblClick", CommandNameArr)

                    Case "Expand MakroKette"
                        ' Expands only the top node by one level, whereas "Expand Alles" expands
                        ' every level.
                        TreeViewMKPub.TopNode.Expand()

                    Case "Expand Alles"
                        TreeViewMKPub.ExpandAll()
                    Case "Befehl duplizieren"
                        MessageBox.Show("Noch nicht!!!")
                    Case "Befehl löschen"
                        Dim flp As FlowLayoutPanel
                        Dim txtbox As TextBox
                        Dim Id As Long
                        ' Needs text boxes named ID, BefehlName and MaccCommId in the panel. A
                        ' missing box, or a non-numeric ID text, throws and is reported by the
                        ' Catch.
                        flp = flpNestSw.Controls.Find("FlpMakroKette", True)(0)
                        txtbox = flp.Controls.Find("ID", True)(0)
                        Id = txtbox.Text
                        Dim BefehlName As String
                        Dim MaccComm As String
                        txtbox = flp.Controls.Find("BefehlName", True)(0)
                        BefehlName = txtbox.Text
                        txtbox = flp.Controls.Find("MaccCommId", True)(0)
                        MaccComm = txtbox.Text
                        ' Removes the value rows by exact key before the command row by ID, then
                        ' redraws the tree for MakroKetteNamePub.
                        DeleteFromTable("tblMakroKetteCommandEnum", "MaccComm", MaccComm, ConnString)
                        DeleteFromTableId("tblMakroKetteCommand", "ID", Id, ConnString)
                        MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)
                        TreeViewMKPub.TopNode.ExpandAll()

                    Case "Expand Befehl"
                        TreeViewMKPub.SelectedNode.ExpandAll()
                    Case "Schrumpfen"
                        TreeViewMKPub.SelectedNode.Collapse()
                    Case "Schrumpfen Alles"
                        TreeViewMKPub.CollapseAll()
                    Case Else



                End Select
            Catch ex As Exception
                MessageBox.Show("ContextMenuStripTree_ItemClicked:  " & ex.Message)
            End Try
            ' Sits outside the Try, so the cursor is reset after reported errors too.
            Me.Cursor = Cursors.Default
        End Sub
    End Class
End Namespace
