' Rebuilds the macro database with a fixed set of basic macro chains and supplies sample texts for
' value fields. After a two-step confirmation, BasicMakrosErstellen empties the three macro
' tables. For each chain it then fills the value arrays with ArrEnumWertDefault, overwrites some
' entries, saves the chain with MakroKetteSave and files one command under it with BefehlInsert.
' MakroKetteSave publishes the new chain's generated name in MakroKetteNamePub and BefehlInsert is
' given that name, so every save must run before its insert. TextBoxEnumText stands apart and only
' maps a field name to a display text.
Imports System.Data.SQLite
Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Maps a value-field name to the sample or hint text shown for it. Any name not matched by a
    ''' Case keeps the initial message, which says that only values from the list are allowed
    ''' (double-click). For example, "Anpassung A2" gives "Anpassung A2 (Nummer)", and "Nur Text"
    ''' gives "Text schreiben".
    ''' </summary>
    Private Function TextBoxEnumText(strEnumName As String) As String
        Dim ResultText As String = "Nur Werte aus der Liste sind zulässig! (DoppeltClick)"
        Try
            Select Case strEnumName
                Case "Eigenschaften Name"
                    ResultText = "Eigenschaften Name"
                Case "Konfigurationen"
                    ResultText = "KonfName1; KonfName2; KonfName3"
                Case "Text1"
                    ResultText = "Text1"
                Case "Text2"
                    ResultText = "Text2"
                Case "Text3"
                    ResultText = "Text3"
                Case "Text4"
                    ResultText = "Text4"
                Case "Anzeigestatus 1"
                    ResultText = "Anzeigestatus 1"
                Case "Anzeigestatus 2"
                    ResultText = "Anzeigestatus 2"
                Case "Anzeigestatus 3"
                    ResultText = "Anzeigestatus 3"
                Case "Anpassung A0"
                    ResultText = "Anpassung A0 (Nummer)"
                Case "Anpassung A1"
                    ResultText = "Anpassung A1 (Nummer)"
                Case "Anpassung A2"
                    ResultText = "Anpassung A2 (Nummer)"
                Case "Anpassung A3"
                    ResultText = "Anpassung A3 (Nummer)"
                Case "Anpassung A4"
                    ResultText = "Anpassung A4 (Nummer)"
                Case "Nur Text"
                    ResultText = "Text schreiben"
                Case "Prefix"
                    ResultText = "Prefix schreiben"
                Case "Suffix"
                    ResultText = "Suffix schreiben"
                Case "Text oben"
                    ResultText = "Text oben schreiben"
                Case "Text unten"
                    ResultText = "Text unten schreiben"
                ' Shafts get a lowercase tolerance letter and bores an uppercase one, as in ISO
                ' fit notation, so "Welle" yields h7 and "Bohrung" below yields H7.
                Case "Welle"
                    ResultText = "h7"
                Case "Bohrung"
                    ResultText = "H7"
                Case "Pos-X"
                    ResultText = "Pos-X"
                Case "Pos-Y"
                    ResultText = "Pos-Y"
                Case "TableTemplate"
                    ResultText = "TableTemplate"
                Case "AnchorX"
                    ResultText = "AnchorX"
                Case "AnchorY"
                    ResultText = "AnchorY"
                Case "Blatt Vorlage"
                    ResultText = "Blatt Vorlage"
                Case "Blattname"
                    ResultText = "Blattname"
                ' Both tolerance limits get the same sample value, 10.
                Case "Min Wert"
                    ResultText = "10"
                Case "Max Wert"
                    ResultText = "10"
            End Select
        Catch ex As Exception
            MessageBox.Show("TextBoxEnumText: " & ex.Message)
        End Try
        Return ResultText
    End Function

    Public Sub BasicMakrosErstellen()
        Try
            ' Carrying on takes Yes to the first question and then No to the second, reversed one.
            ' Either other answer leaves before the wait cursor is set, so nothing has to be
            ' restored.
            If MsgBox("Alle vorhandene Makros löschen und Grundmakros erstellen?", vbYesNo) = MsgBoxResult.No Then Exit Sub
            If MsgBox("Alle vorhandene Makros doch nicht löschen?", vbYesNo) = MsgBoxResult.Yes Then MessageBox.Show("Makros sind nicht gelöscht") : Exit Sub
            Me.Cursor = Cursors.WaitCursor
            ' The arrays start as Nothing. ArrEnumWertDefault fills them through its parameters,
            ' so it must run before any element is assigned.
            Dim ArrWerte As Array = Nothing
            Dim ArrKopp As Array = Nothing
            Dim ArrWert2 As Array = Nothing
            ' The command-value rows and command rows are cleared before the chains they belong
            ' to, so no command row is left pointing at a deleted chain.
            DeleteFromTable("tblMakroKetteCommandEnum", "-x-", "-x-", ConnString)
            DeleteFromTable("tblMakroKetteCommand", "-x-", "-x-", ConnString)
            DeleteFromTable("tblMakroKette", "-x-", "-x-", ConnString)
            ' The first chain saves the defaults unchanged. The next chain reuses the same arrays
            ' and changes only the two entries below.
            ArrEnumWertDefault("Ansicht bereinigen", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Mittelkreuze und Mittellinie löschen - Ungebundene", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Ansicht bereinigen", ArrWerte, ArrKopp, ArrWert2)
            ' Each entry reads "label÷value÷ .". Here the value True switches the option on, in
            ' contrast to the defaults just saved.
            ArrWerte(0) = "Mittelkreuze÷True÷ ."
            ArrWerte(1) = "Mittellinie÷True÷ ."
            MakroKetteSave(0, "Mittelkreuze und Mittellinie löschen - Alle", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Ansicht bereinigen", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Ansicht Tangentiale Kante", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Tangentiele Kante", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Ansicht Tangentiale Kante", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Bemaßung Genauigkeit", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Bemaßung Genauigkeit - 2-4-3-6", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Genauigkeit", ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(1) = "Primary÷0÷ ."
            ArrWerte(2) = "Dual÷2÷ ."
            MakroKetteSave(0, "Bemaßung Genauigkeit - 0-2-3-6", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Genauigkeit", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Bemaßung Pfeilseite", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Bemaßung Pfeilseite", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Pfeilseite", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Bemaßung Pfeile Typ", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Bemaßung Pfeile Typ", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Pfeile Typ", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Bemaßung Text", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Bemaßung Text", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Text", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Bemaßung Text zentrieren", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Bemaßung Text zentrieren", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Text zentrieren", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Bemaßung Toleranz", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Bemaßung Toleranz - Keine", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", ArrWerte, ArrKopp, ArrWert2)
            ' Changes pile up across the chains that follow: the ±1 chain changes only the type,
            ' and the +0.5 -0.8 chain then also sets the limits at indices 3 and 4.
            ArrWerte(0) = "Toleranz Typ÷4÷ ."
            MakroKetteSave(0, "Bemaßung Toleranz ±1", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(0) = "Toleranz Typ÷2÷ ."
            ArrWerte(3) = "Min Wert÷0.5÷ ."
            ArrWerte(4) = "Max Wert÷0.8÷ ."
            MakroKetteSave(0, "Bemaßung Toleranz +0.5 -0.8", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", ArrWerte, ArrKopp, ArrWert2)
            ' The defaults are reloaded before the H7 chain so that the 0.5 and 0.8 limits from
            ' the chain before do not carry over.
            ArrEnumWertDefault("Bemaßung Toleranz", 0, ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(0) = "Toleranz Typ÷7÷ ."
            ArrWerte(1) = "Bohrung÷H7÷ ."
            MakroKetteSave(0, "Bemaßung Toleranz Bohrung H7", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", ArrWerte, ArrKopp, ArrWert2)
            ' The defaults are reloaded again so that the bore value H7 at index 1 does not remain
            ' next to the shaft value h7 at index 2.
            ArrEnumWertDefault("Bemaßung Toleranz", 0, ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(0) = "Toleranz Typ÷7÷ ."
            ArrWerte(2) = "Welle÷h7÷ ."
            MakroKetteSave(0, "Bemaßung Toleranz Welle h7", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Bemaßung Toleranz", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument Anzeigestatus Normteile", 0, ArrWerte, ArrKopp, ArrWert2)
            ' The three flags fill the SldPrt, SldAsm and SldDrw columns. These display-state
            ' chains are marked Yes only for assemblies.
            MakroKetteSave(0, "Anzeigestatus - Normal", "No", "Yes", "No", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Anzeigestatus Normteile", ArrWerte, ArrKopp, ArrWert2)
            ' Index 6 is the only entry that changes between the three display-state chains.
            ArrWerte(6) = "Anzeigestatus Aktiv÷2÷ ."
            MakroKetteSave(0, "Anzeigestatus - ohne Normteile Muster", "No", "Yes", "No", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Anzeigestatus Normteile", ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(6) = "Anzeigestatus Aktiv÷3÷ ."
            MakroKetteSave(0, "Anzeigestatus - ohne Normteile", "No", "Yes", "No", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Anzeigestatus Normteile", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument Einblenden Alles", 0, ArrWerte, ArrKopp, ArrWert2)
            ' The show and hide chains are marked for all three document types. The hide variant
            ' differs only in entry 0.
            MakroKetteSave(0, "Dokument Einblenden Alles", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Einblenden Alles", ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(0) = "Einblenden Alles÷False÷ ."
            MakroKetteSave(0, "Dokument Ausblenden Alles", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Einblenden Alles", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument ausblenden einblenden", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Dokument ausblenden einblenden", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument ausblenden einblenden", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument Zeichnung Struktur", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Zeichnung Struktur", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Zeichnung Struktur", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument Blatt einstellen", 0, ArrWerte, ArrKopp, ArrWert2)
            ' A0 to A3 share one set of defaults. Each of them overwrites the same three entries
            ' (sheet size, template size and the template path from Settings), so no reload is
            ' needed between them.
            ArrWerte(1) = "Blatt Grosse÷0÷ ."
            ArrWerte(2) = "Vorlage Grosse÷0÷ ."
            ArrWerte(3) = "Blatt Vorlage÷" & Settings.VorlageA0 & "÷ ."
            MakroKetteSave(0, "A0", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(1) = "Blatt Grosse÷1÷ ."
            ArrWerte(2) = "Vorlage Grosse÷1÷ ."
            ArrWerte(3) = "Blatt Vorlage÷" & Settings.VorlageA1 & "÷ ."
            MakroKetteSave(0, "A1", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(1) = "Blatt Grosse÷2÷ ."
            ArrWerte(2) = "Vorlage Grosse÷2÷ ."
            ArrWerte(3) = "Blatt Vorlage÷" & Settings.VorlageA2 & "÷ ."
            MakroKetteSave(0, "A2", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(1) = "Blatt Grosse÷3÷ ."
            ArrWerte(2) = "Vorlage Grosse÷3÷ ."
            ArrWerte(3) = "Blatt Vorlage÷" & Settings.VorlageA3 & "÷ ."
            MakroKetteSave(0, "A3", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", ArrWerte, ArrKopp, ArrWert2)

            ' The A4 chains reload the defaults first and then set the same three entries, with
            ' size codes 4 and 5.
            ArrEnumWertDefault("Dokument Blatt einstellen", 0, ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(1) = "Blatt Grosse÷4÷ ."
            ArrWerte(2) = "Vorlage Grosse÷4÷ ."
            ArrWerte(3) = "Blatt Vorlage÷" & Settings.VorlageA4_H & "÷ ."
            MakroKetteSave(0, "A4_Horizontal", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument Blatt einstellen", 0, ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(1) = "Blatt Grosse÷5÷ ."
            ArrWerte(2) = "Vorlage Grosse÷5÷ ."
            ArrWerte(3) = "Blatt Vorlage÷" & Settings.VorlageA4_V & "÷ ."
            MakroKetteSave(0, "A4_Vertikal", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument Blatt einstellen", 0, ArrWerte, ArrKopp, ArrWert2)
            ' Size code 100 is used for both scale chains. Besides the size entries, they set
            ' scale adjustment (Vergr here, Verkl below) and turn off view-scale adjustment.
            ArrWerte(1) = "Blatt Grosse÷100÷ ."
            ArrWerte(2) = "Vorlage Grosse÷100÷ ."
            ArrWerte(3) = "Blatt Vorlage÷0~0÷ ."
            ArrWerte(4) = "Blattmaßstab anpassen÷Vergr÷ ."
            ArrWerte(5) = "Ansichtmaßstab anpassen÷False÷ ."
            MakroKetteSave(0, "Blattmaßstab  vergrößern", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument Blatt einstellen", 0, ArrWerte, ArrKopp, ArrWert2)
            ArrWerte(1) = "Blatt Grosse÷100÷ ."
            ArrWerte(2) = "Vorlage Grosse÷100÷ ."
            ArrWerte(3) = "Blatt Vorlage÷0~0÷ ."
            ArrWerte(4) = "Blattmaßstab anpassen÷Verkl÷ ."
            ArrWerte(5) = "Ansichtmaßstab anpassen÷False÷ ."
            MakroKetteSave(0, "Blattmaßstab  verkleinern", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Blatt einstellen", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument ExcludeFromCutList", 0, ArrWerte, ArrKopp, ArrWert2)
            ' This chain is marked for parts only.
            MakroKetteSave(0, "Blechteile - ExcludeFromCutList", "Yes", "No", "No", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument ExcludeFromCutList", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument Eigenschaften", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "EigenschaftenA", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Eigenschaften", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Dokument Eigenschaften aus Tabelle", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Eigenschaften Tabelle A", "Yes", "Yes", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Dokument Eigenschaften aus Tabelle", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Stückliste Einfügen", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Stückliste Einfügen", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Stückliste Einfügen", ArrWerte, ArrKopp, ArrWert2)

            ArrEnumWertDefault("Stückliste mit Ansichten verbinden", 0, ArrWerte, ArrKopp, ArrWert2)
            MakroKetteSave(0, "Stückliste mit Ansichten verbinden", "No", "No", "Yes", "0")
            BefehlInsert(MakroKetteNamePub, "Stückliste mit Ansichten verbinden", ArrWerte, ArrKopp, ArrWert2)
            ' The cursor is set back on the normal path and again in the handler below. An
            ' exception ends the whole run, so chains saved before the failure stay in the tables.
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show("BasicMakrosErstellen: " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Creates a chain row when Id is 0 and otherwise updates an existing one. The three Yes/No
    ''' strings are written to SldPrt, SldAsm and SldDrw. Only the insert path sets
    ''' MakroKetteNamePub and writes Nutzung.
    ''' </summary>
    Private Sub MakroKetteSave(Id As Long, MakroKetteText As String, SldPrt As String, SldAsm As String, SldDrw As String, Nutzung As String)
        Dim ChangedID As Long
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Only the insert branch publishes a name, so BefehlInsert calls made after an update
            ' still use whatever chain name was published last.
            If Id = 0 Then
                Dim ArgStrArr(0) As String
                ArgStrArr(0) = MakroKetteText
                ' The row is inserted with just the chain text. The following lookup then finds it
                ' by searching MakroKetteName for that same text and returns its ID.
                InsertInTable(ConnString, "tblMakroKette", ArgStrArr)
                ChangedID = WertLongAuslesen(ConnString, "tblMakroKette", "MakroKetteName", MakroKetteText, "-x-", "-x-", "ID")
                ' The generated name replaces the text in MakroKetteName, so an ID of 17 gives
                ' "MakroKette 17". Every row saved here is renamed this way, so a later chain with
                ' the same text should again match only its own new row.
                MakroKetteNamePub = "MakroKette " & ChangedID
                TextUpdateId(ConnString, "tblMakroKette", ChangedID, "MakroKetteName", MakroKetteNamePub)
                ' The text the user sees moves into MakroKetteText once the name column holds the
                ' generated name.
                TextUpdateId(ConnString, "tblMakroKette", ChangedID, "MakroKetteText", MakroKetteText)
                TextUpdateId(ConnString, "tblMakroKette", ChangedID, "SldPrt", SldPrt)
                TextUpdateId(ConnString, "tblMakroKette", ChangedID, "SldAsm", SldAsm)
                TextUpdateId(ConnString, "tblMakroKette", ChangedID, "SldDrw", SldDrw)
                TextUpdateId(ConnString, "tblMakroKette", ChangedID, "Nutzung", Nutzung)
            Else
                ' An existing row keeps its generated name and its Nutzung value. Only the text
                ' and the three document-type flags change.
                TextUpdateId(ConnString, "tblMakroKette", Id, "MakroKetteText", MakroKetteText)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldPrt", SldPrt)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldAsm", SldAsm)
                TextUpdateId(ConnString, "tblMakroKette", Id, "SldDrw", SldDrw)
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            ' The message names this method, so a failure here can be told apart from the one the
            ' caller then shows.
            MessageBox.Show("MakroKetteSave: " & ex.Message)
            ' The caller stops too, so no command is filed under the previous chain.
            Throw
        End Try
    End Sub

End Class
End Namespace
