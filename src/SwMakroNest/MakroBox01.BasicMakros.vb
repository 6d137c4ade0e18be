' Rebuilds the default set of macro chains in the SQLite tables after the user confirms twice, and
' handles the context menu for the chain currently selected. Each default chain is made by calling
' MakroKetteSave and then BefehlInsert. MakroKetteSave creates the chain row and stores its
' generated name in MakroKetteNamePub, and BefehlInsert reads that shared name to file one command
' and its parameter rows under it. The parameter arrays are reset through ArrEnumWertDefault and
' then edited in place, so each variant inherits every entry the previous one left unchanged. The
' context menu works on whatever chain MakroKetteNamePub names at the time.
Imports Devart.Data.SQLite
Imports System.ComponentModel

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits Form

    ''' <summary>
    ''' Replaces every chain with a fixed list of defaults; the order of the pairs below matters
    ''' because each BefehlInsert files its command under the chain created by the MakroKetteSave
    ''' just before it.
    ''' </summary>
    Public Sub BasicMakrosErstellen()

        Try

            Dim antwort As Integer
            antwort = MsgBox("Alle vorhandene Makros löschen und Grundmakros erstellen?", MsgBoxStyle.YesNo)
            If antwort = vbNo Then
                Exit Sub
            Else
                ' The second question is inverted: answering Yes here cancels, so only No followed
                ' by No reaches the deletion.
                antwort = MsgBox("Alle vorhandene Makros doch nicht löschen?", MsgBoxStyle.YesNo)
                If antwort = vbYes Then
                    MessageBox.Show("Makros sind nicht gelöscht")
                    Exit Sub
                Else
                End If
            End If

            Me.Cursor = Cursors.WaitCursor

            Dim arEnum As Array = Nothing
            Dim arEnumWert As Array = Nothing
            Dim arTyp As Array = Nothing
            ' Rows are cleared child-first (parameter rows, then commands, then chains), with
            ' '-x-' passed where a filter column and value would go.
            DeleteFromTable("tblMakroKetteCommandEnum", "-x-", "-x-", ConnString)
            DeleteFromTable("tblMakroKetteCommand", "-x-", "-x-", ConnString)
            DeleteFromTable("tblMakroKette", "-x-", "-x-", ConnString)

            ' The code indexes arEnum right after this call, so the call must leave the three
            ' arrays filled with the command's default entries.
            ArrEnumWertDefault("Ansicht bereinigen", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Mittelkreuze und Mittellinie löschen - Ungebundene", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Ansicht bereinigen", arEnum, arEnumWert, arTyp)

            ' Only entries 0 and 1 change; all other entries keep the defaults from the call
            ' above, and the same arrays are passed again to BefehlInsert.
            arEnum(0) = "Mittelkreuze÷True÷ ."
            arEnum(1) = "Mittellinie÷True÷ ."

            MakroKetteSave(0, "Mittelkreuze und Mittellinie löschen - Alle", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Ansicht bereinigen", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Ansicht Tangentiale Kante", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Tangentiele Kante", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Ansicht Tangentiale Kante", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Bemaßung Genauigkeit", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Bemaßung Genauigkeit - 2-4-3-6", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Genauigkeit", arEnum, arEnumWert, arTyp)

            ' Entries are edited cumulatively: this variant keeps entry 0 and everything past 2
            ' from the previous default set.
            arEnum(1) = "Primary÷0÷ ."
            arEnum(2) = "Dual÷2÷ ."

            MakroKetteSave(0, "Bemaßung Genauigkeit - 0-2-3-6", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Genauigkeit", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Bemaßung Pfeilseite", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Bemaßung Pfeilseite", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Pfeilseite", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Bemaßung Pfeile Typ", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Bemaßung Pfeile Typ", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Pfeile Typ", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Bemaßung Text", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Bemaßung Text", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Text", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Bemaßung Text zentrieren", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Bemaßung Text zentrieren", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Text zentrieren", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Bemaßung Toleranz", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Bemaßung Toleranz - Keine", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", arEnum, arEnumWert, arTyp)

            ' Entry 0 is changed on top of the "Keine" defaults, and the next variant builds on
            ' this one in turn.
            arEnum(0) = "Toleranz Typ÷4÷ ."
            MakroKetteSave(0, "Bemaßung Toleranz ±1", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", arEnum, arEnumWert, arTyp)

            arEnum(0) = "Toleranz Typ÷2÷ ."
            ' These two values stay in the arrays after this step, which is why the H7 variant
            ' below resets to defaults first.
            arEnum(3) = "Min Wert÷0.5÷ ."
            arEnum(4) = "Max Wert÷0.8÷ ."
            MakroKetteSave(0, "Bemaßung Toleranz +0.5 -0.8", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", arEnum, arEnumWert, arTyp)

            ' Without this reset the H7 chain would inherit Toleranz Typ 2 and the min/max values
            ' 0.5 and 0.8 from the previous variant.
            ArrEnumWertDefault("Bemaßung Toleranz", 0, arEnum, arEnumWert, arTyp)
            arEnum(0) = "Toleranz Typ÷7÷ ."
            arEnum(1) = "Bohrung÷H7÷ ."
            MakroKetteSave(0, "Bemaßung Toleranz Bohrung H7", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Bemaßung Toleranz", 0, arEnum, arEnumWert, arTyp)
            arEnum(0) = "Toleranz Typ÷7÷ ."
            arEnum(2) = "Welle÷h7÷ ."
            MakroKetteSave(0, "Bemaßung Toleranz Welle h7", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument Anzeigestatus Normteile", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Anzeigestatus - Normal", "No", "Yes", "No", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Anzeigestatus Normteile", arEnum, arEnumWert, arTyp)

            ' Entry 6 holds the active display state; only it differs between these three
            ' variants.
            arEnum(6) = "Anzeigestatus Aktiv÷2÷ ."
            MakroKetteSave(0, "Anzeigestatus - ohne Normteile Muster", "No", "Yes", "No", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Anzeigestatus Normteile", arEnum, arEnumWert, arTyp)

            arEnum(6) = "Anzeigestatus Aktiv÷3÷ ."
            MakroKetteSave(0, "Anzeigestatus - ohne Normteile", "No", "Yes", "No", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Anzeigestatus Normteile", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument Einblenden Alles", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Dokument Einblenden Alles", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Einblenden Alles", arEnum, arEnumWert, arTyp)

            arEnum(0) = "Einblenden Alles÷False÷ ."
            MakroKetteSave(0, "Dokument Ausblenden Alles", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Einblenden Alles", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument ausblenden einblenden", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Dokument ausblenden einblenden", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument ausblenden einblenden", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument Zeichnung Struktur", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Zeichnung Struktur", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Zeichnung Struktur", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument Blatt einstellen", 0, arEnum, arEnumWert, arTyp)
            arEnum(1) = "Blatt Grosse÷0÷ ."
            arEnum(2) = "Vorlage Grosse÷0÷ ."
            ' The template setting is embedded between ÷ separators, so it becomes the second
            ' field of the stored row only if it contains no ÷ itself.
            arEnum(3) = "Blatt Vorlage÷" & Settings.VorlageA0 & "÷ ."
            MakroKetteSave(0, "A0", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", arEnum, arEnumWert, arTyp)

            ' A1 to A3 reuse the arrays as A0 left them; only entries 1 to 3 are overwritten each
            ' time.
            arEnum(1) = "Blatt Grosse÷1÷ ."
            arEnum(2) = "Vorlage Grosse÷1÷ ."
            arEnum(3) = "Blatt Vorlage÷" & Settings.VorlageA1 & "÷ ."
            MakroKetteSave(0, "A1", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", arEnum, arEnumWert, arTyp)

            arEnum(1) = "Blatt Grosse÷2÷ ."
            arEnum(2) = "Vorlage Grosse÷2÷ ."
            arEnum(3) = "Blatt Vorlage÷" & Settings.VorlageA2 & "÷ ."
            MakroKetteSave(0, "A2", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", arEnum, arEnumWert, arTyp)

            arEnum(1) = "Blatt Grosse÷3÷ ."
            arEnum(2) = "Vorlage Grosse÷3÷ ."
            arEnum(3) = "Blatt Vorlage÷" & Settings.VorlageA3 & "÷ ."
            MakroKetteSave(0, "A3", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", arEnum, arEnumWert, arTyp)

            ' The A4 variants and the scale variants start from fresh defaults instead of the A3
            ' state.
            ArrEnumWertDefault("Dokument Blatt einstellen", 0, arEnum, arEnumWert, arTyp)
            arEnum(1) = "Blatt Grosse÷4÷ ."
            arEnum(2) = "Vorlage Grosse÷4÷ ."
            arEnum(3) = "Blatt Vorlage÷" & Settings.VorlageA4_H & "÷ ."
            MakroKetteSave(0, "A4_Horizontal", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument Blatt einstellen", 0, arEnum, arEnumWert, arTyp)
            arEnum(1) = "Blatt Grosse÷5÷ ."
            arEnum(2) = "Vorlage Grosse÷5÷ ."
            arEnum(3) = "Blatt Vorlage÷" & Settings.VorlageA4_V & "÷ ."
            MakroKetteSave(0, "A4_Vertikal", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument Blatt einstellen", 0, arEnum, arEnumWert, arTyp)
            arEnum(1) = "Blatt Grosse÷100÷ ."
            arEnum(2) = "Vorlage Grosse÷100÷ ."
            ' The scale variants use 100 for both sizes and the fixed value 0~0 for the template;
            ' only entry 4 differs between enlarging and shrinking.
            arEnum(3) = "Blatt Vorlage÷0~0÷ ."
            arEnum(4) = "Blattmaßstab anpassen÷Vergr÷ ."
            arEnum(5) = "Ansichtmaßstab anpassen÷False÷ ."
            MakroKetteSave(0, "Blattmaßstab  vergrößern", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument Blatt einstellen", 0, arEnum, arEnumWert, arTyp)
            arEnum(1) = "Blatt Grosse÷100÷ ."
            arEnum(2) = "Vorlage Grosse÷100÷ ."
            arEnum(3) = "Blatt Vorlage÷0~0÷ ."
            arEnum(4) = "Blattmaßstab anpassen÷Verkl÷ ."
            arEnum(5) = "Ansichtmaßstab anpassen÷False÷ ."
            MakroKetteSave(0, "Blattmaßstab  verkleinern", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument ExcludeFromCutList", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Blechteile - ExcludeFromCutList", "Yes", "No", "No", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument ExcludeFromCutList", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument Eigenschaften", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "EigenschaftenA", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Eigenschaften", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Dokument Eigenschaften aus Tabelle", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Eigenschaften Tabelle A", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Eigenschaften aus Tabelle", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Stückliste Einfügen", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Stückliste Einfügen", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Stückliste Einfügen", arEnum, arEnumWert, arTyp)

            ArrEnumWertDefault("Stückliste mit Ansichten verbinden", 0, arEnum, arEnumWert, arTyp)
            MakroKetteSave(0, "Stückliste mit Ansichten verbinden", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Stückliste mit Ansichten verbinden", arEnum, arEnumWert, arTyp)

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Any failure in the sequence stops here, leaving the chains created so far in the
            ' tables.
            Me.Cursor = Cursors.Default
            MessageBox.Show("BasicMakrosErstellen: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' With Id 0 a new chain row is created and its name is published in MakroKetteNamePub; with
    ''' any other Id the existing row's text and three document-type flags are overwritten.
    ''' </summary>
    Private Sub MakroKetteSave(ByVal Id As Long, ByVal MakroKetteText As String, ByVal SldPrt As String, ByVal SldAsm As String, ByVal SldDrw As String, ByVal Nutzung As String)
        Me.Cursor = Cursors.WaitCursor

        Try

            If Id = 0 Then
                Dim fillTb() As String = {MakroKetteText}
                ' The text is inserted as the only value, and the lookup below finds the new row
                ' by matching it in MakroKetteName, so it must reach that column.
                InsertInTable(ConnString, "tblMakroKette", fillTb)

                Dim MakroKetteId As Long = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteText, "-x-", "-x-", "ID")

                ' The placeholder text is replaced by a name built from the row ID, e.g. ID 7
                ' gives "MakroKette 7"; callers and the context menu rely on this shared field.
                MakroKetteNamePub = "MakroKette " & MakroKetteId
                TextUpdateId(ConnString, "tblMakroKette", MakroKetteId, "MakroKetteName", MakroKetteNamePub)
                TextUpdateId(ConnString, "tblMakroKette", MakroKetteId, "MakroKetteText", MakroKetteText)
                TextUpdateId(ConnString, "tblMakroKette", MakroKetteId, "SldPrt", SldPrt)
                TextUpdateId(ConnString, "tblMakroKette", MakroKetteId, "SldAsm", SldAsm)
                TextUpdateId(ConnString, "tblMakroKette", MakroKetteId, "SldDrw", SldDrw)
                TextUpdateId(ConnString, "tblMakroKette", MakroKetteId, "Nutzung", Nutzung)

            Else
                ' The update path leaves MakroKetteName and Nutzung unchanged.
                TextUpdateId(ConnString, "tblMakroKette", Id, "MakroKetteText", MakroKetteText)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldPrt", SldPrt)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldAsm", SldAsm)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldDrw", SldDrw)
            End If

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' The error is shown and passed on, so the caller stops and files no command under
            ' the previous chain.
            MessageBox.Show("MakroKetteSave: " + ex.Message)
            Throw
        End Try

    End Sub

    ''' <summary>
    ''' Creates one command row under the named chain, gives it the next sort position, stores one
    ''' parameter row per ArEnum entry, and then refreshes the tree view.
    ''' </summary>
    Private Sub BefehlInsert(ByVal MakroKetteName As String, ByVal CommandName As String, ByVal ArEnum As Array, ByVal ArEnumWert As Array, ByVal arTyp As Array)

        Me.Cursor = Cursors.WaitCursor
        ' A one-element array is used for the first insert; it is resized to four fields later for
        ' the parameter rows.
        Dim dummyArray(0) As String
        ' Temporary key built from the user name and the current hour, minute and second, used
        ' only to find the freshly inserted row again.
        Dim BenWert As String = BenutzerName & Now.Hour & Now.Minute & Now.Second

        Try

            dummyArray(0) = BenWert
            InsertInTable(ConnString, "tblMakroKetteCommand", dummyArray)
            ' The ID is read back through the temporary key, which is then overwritten by the real
            ' chain name below.
            Dim fillId As Long = WertLongAuslesen(ConnString, "tblMakroKetteCommand", "MakroKetteName", BenWert, "-x-", "-x-", "ID")

            ' Composite key linking parameter rows to this command, e.g. "MakroKette 7÷Bemaßung
            ' Text÷42" for command row 42.
            Dim MacCom As String = MakroKetteName & "÷" & CommandName & "÷" & fillId

            TextUpdateId(ConnString, "tblMakroKetteCommand", fillId, "MakroKetteName", MakroKetteName)
            TextUpdateId(ConnString, "tblMakroKetteCommand", fillId, "CommandName", CommandName)
            TextUpdateId(ConnString, "tblMakroKetteCommand", fillId, "MacCom", MacCom)

            ' The count includes the row just inserted, so the first command of a chain gets Sort
            ' 5, the second 10, and so on.
            Dim arTb As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommand", "Sort", "MakroKetteName", MakroKetteName, "-x-", "-x-", "Sort")
            ' The integer product is stored in a String and written as text.
            Dim cou As String = (arTb.GetUpperBound(0) + 1) * 5
            TextUpdateId(ConnString, "tblMakroKetteCommand", fillId, "Sort", cou)

            Dim arStr() As String
            ReDim dummyArray(3)

            ' This check runs after the command row has already been written, so on this path the
            ' command stays in the table with no parameter rows.
            If IsNothing(ArEnum) Or IsNothing(ArEnumWert) Then
                MessageBox.Show("Arrays to Insert stimmen nicht!!!")
                MakroKetteTreeView("-x-", "-x-")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            ' Each entry must split into at least three ÷-separated parts: name, value, and a
            ' third field; e.g. "Mittelkreuze÷True÷ ." stores "Mittelkreuze", "True" and " .".
            For i = 0 To ArEnum.GetUpperBound(0)
                arStr = Split(ArEnum(i), "÷")
                dummyArray(0) = MacCom
                dummyArray(1) = arStr(0)
                dummyArray(2) = arStr(1)
                dummyArray(3) = arStr(2)
                InsertInTable(ConnString, "tblMakroKetteCommandEnum", dummyArray)
            Next

            ' The tree view is redrawn for the chain named in MakroKetteNamePub rather than the
            ' MakroKetteName argument; both are the same when called from BasicMakrosErstellen.
            MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)
            TreeViewMKPub.TopNode.ExpandAll()
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Errors are shown but not passed on, so BasicMakrosErstellen continues with its next
            ' chain.
            MessageBox.Show("MakroKetteName: " + ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Every action uses MakroKetteNamePub as the current chain; the menu text of the clicked item
    ''' chooses the action.
    ''' </summary>
    Private Sub ContextMenuMakroKette_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles ContextMenuMakroKette.ItemClicked
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim itemContext As String = e.ClickedItem.ToString

            Select Case itemContext
                Case "Makro entfernen"
                    ' The Long result is narrowed to Integer.
                    Dim fillMainMakroKette As Integer = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteNamePub, "-x-", "-x-", "ID")

                    ' Deletes only if the chain's ID matches the trailing digits of its name, e.g.
                    ' "MakroKette 12" with ID 12 compares "12" with 12 and passes.
                    If fillMainMakroKette = Strings.Right(MakroKetteNamePub, Len(CStr(fillMainMakroKette))) Then
                        MakroKetteDelete(MakroKetteNamePub, fillMainMakroKette)
                    Else
                        MessageBox.Show("Kein MakroKette ausgewählt!!!")
                    End If

                Case "Makro anpassen"
                    ' Only reloads the tree view for the current chain; nothing is changed in the
                    ' tables.
                    MakroKetteTreeView("MakroKetteName", MakroKetteNamePub)

                Case "Makro duplizieren"
                    ' Unlike removal, duplication runs without checking the ID against the name.
                    Dim fillMainMakroKette As Integer = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteNamePub, "-x-", "-x-", "ID")

                    MakroKetteCopy(MakroKetteNamePub, fillMainMakroKette)


                ' Any other menu item does nothing.
                Case Else

            End Select

            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' On an error the cursor is not reset to the default here.
            MessageBox.Show("ContextMenuMakroKette_ItemClicked: " + ex.Message)
        End Try
    End Sub
End Class
End Namespace
