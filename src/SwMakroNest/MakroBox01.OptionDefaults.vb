Imports SolidWorks.Interop.sldworks

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits Form

    ''' <summary>
    ''' Returns the defaults and choices for the macro command named by ComName through the three
    ''' ByRef arrays. arrTypA gets the command's three Yes/No flags unchanged. arrEnumA gets one
    ''' "name÷value÷info" string per parameter. arrEnumWertA gets the "value÷label" choices for the
    ''' parameter at position intEnum only. Every early exit returns without assigning the outputs
    ''' it has not reached, so callers see their own prior contents there.
    ''' </summary>
    Private Sub ArrEnumWertDefault(ComName As String, intEnum As Integer, ByRef arrEnumA As System.Array, ByRef arrEnumWertA As System.Array, ByRef arrTypA As System.Array)
        'Übergabewerte: ComName, intEnum 
        '               ByRef arrEnumA, ByRef arrEnumWertA, ByRef arrTypA

        If Date.Now >= New Date(2024, 8, 1) Then
            ' Once the system clock reaches the cutoff tested above, this message replaces all
            ' work. The return that follows sits outside the Try, so none of the three ByRef
            ' arrays is assigned, the caller keeps whatever it passed in, and no second message
            ' comes from the Catch.
            MessageBox.Show("Expiry date: 01.08.2024. 'support@makro-autor.example'")
            Exit Sub
        End If
        ' Any exception below is caught at the end of this block. Outputs already assigned before
        ' the failure keep their new values, and later ones are left as the caller passed them.
        Try
            ' Each named Case below fills arrTyp with a new three-element array literal of
            ' "Yes"/"No" strings. That whole array is later handed to arrTypA, so the caller
            ' receives exactly three flags in the order written in the Case.
            Dim arrTyp() As String
            ' Each arrEnumWert entry is split on "÷" and needs at least three fields. Field 0 is
            ' the parameter name, field 1 the default value and field 2 an info text. Fields past
            ' the third are dropped when arrEnumA is built.
            Dim arrEnumWert(0) As String 'ParameterWert, ParameterName÷ Ganzzahl oder Kommazahl÷Nur für Information.
            ' Each arrEnum entry is split on "÷". Field 0 is the position of the parameter in
            ' arrEnumWert and must be numeric text in every entry. Field 1 is the value and field
            ' 2 the label, and later fields are dropped. For example, "8÷Blatt÷ aktives Blatt"
            ' belongs to arrEnumWert(8).
            Dim arrEnum(0) As String 'ParameterWert
            ' Holds the fields of whichever entry is being split, and both loops at the end reuse
            ' it. Split on "÷" returns the whole entry as a single field when the separator is
            ' missing, so a short entry shows up as an index error rather than as a wrong value.
            Dim strTr() As String

            ' ComName must match one of these labels. Anything else goes to Case Else, which
            ' returns before any output is assigned.
            Select Case ComName
                ' Three parameters: two cleanup switches and a range. Their defaults,
                ' "Ungebundene" and "Blatt", also appear among the choices for indices 0, 1 and 2.
                ' Nothing here checks that a default appears in its own choice list, because each
                ' list is built on its own.
                Case "Ansicht bereinigen"
                    ' Every command in this method that has a "Bereich" parameter uses this same
                    ' "No", "No", "Yes" pattern, and it is copied to arrTypA unchanged after the
                    ' Select.
                    arrTyp = {"No", "No", "Yes"}
                    ' arrEnumWert starts with one slot from its declaration, so Preserve only
                    ' carries over an empty slot 0, which the next line overwrites. The bound 2
                    ' matches the three entries filled below; a larger bound would leave a slot
                    ' that the split loop cannot read.
                    ReDim Preserve arrEnumWert(2)
                    arrEnumWert(0) = "Mittelkreuze÷Ungebundene÷ ."
                    arrEnumWert(1) = "Mittellinie÷Ungebundene÷ ."
                    arrEnumWert(2) = "Bereich÷Blatt÷ ."
                    ' The ReDim bound must equal the last index filled. Every slot up to the bound
                    ' is split and its first field converted with CDbl, so an unfilled slot cannot
                    ' be parsed as an index.
                    ReDim Preserve arrEnum(8)
                    ' Index 0 gets three choices here, and index 1 gets the same three values with
                    ' its own entries. The first field must equal the parameter's position in
                    ' arrEnumWert, so these entries are returned only to a caller asking with
                    ' intEnum = 0.
                    arrEnum(0) = "0÷False÷ nicht löschen"
                    arrEnum(1) = "0÷True÷ alle löschen"
                    arrEnum(2) = "0÷Ungebundene÷ Nur ungebundene"
                    arrEnum(3) = "1÷False÷ nicht löschen"
                    arrEnum(4) = "1÷True÷ alle löschen"
                    arrEnum(5) = "1÷Ungebundene÷ Nur ungebundene"
                    ' Each command's "Bereich" choices use the index of its "Bereich" entry in
                    ' arrEnumWert. Here that is 2, and in "Bemaßung Toleranz" it is 8. Moving a
                    ' parameter means renumbering its choices as well.
                    arrEnum(6) = "2÷Ansicht÷ active Ansicht"
                    arrEnum(7) = "2÷Blatt÷ actives Blatt"
                    arrEnum(8) = "2÷Dokument÷ actives Dokument"
                ' Field 1 of every choice here is a small integer kept as text, and field 2 is the
                ' name of an swconst constant used as the label. Nothing in this method converts
                ' either of them. The defaults 1 and 0 fall inside the listed ranges 0 to 2 and 0
                ' to 7.
                Case "Ansicht Tangentiale Kante"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(2)
                    arrEnumWert(0) = "KantenTyp÷1÷ ."
                    arrEnumWert(1) = "LinieTyp÷0÷ ."
                    arrEnumWert(2) = "Bereich÷Ansicht÷ ."
                    ' Bound 13 counts three choices for index 0, eight for index 1 and three for
                    ' index 2: 3 + 8 + 3 = 14 entries in slots 0 to 13.
                    ReDim Preserve arrEnum(13)
                    arrEnum(0) = "0÷0÷swTangentEdgesHidden"
                    arrEnum(1) = "0÷1÷swTangentEdgesVisibleAndFonted"
                    arrEnum(2) = "0÷2÷swTangentEdgesVisible"
                    arrEnum(3) = "1÷0÷swLineCONTINUOUS"
                    arrEnum(4) = "1÷1÷swLineHIDDEN"
                    arrEnum(5) = "1÷2÷swLinePHANTOM"
                    arrEnum(6) = "1÷3÷swLineCHAIN"
                    arrEnum(7) = "1÷4÷swLineCENTER"
                    arrEnum(8) = "1÷5÷swLineSTITCH"
                    arrEnum(9) = "1÷6÷swLineCHAINTHICK"
                    arrEnum(10) = "1÷7÷swLineDEFAULT"
                    arrEnum(11) = "2÷Ansicht÷ aktive Ansicht"
                    arrEnum(12) = "2÷Blatt÷ aktives Blatt"
                    arrEnum(13) = "2÷Dokument÷ aktives Dokument"
                ' This command has nine parameters and the largest hand-written choice table in
                ' this method. Field 1 of indices 1 and 2 holds fit designations as plain text,
                ' and indices 3 and 4 offer decimal texts such as "0.1"; only field 0 of an entry
                ' is ever parsed as a number.
                Case "Bemaßung Toleranz"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(8)
                    arrEnumWert(0) = "Toleranz Typ÷0÷ ."
                    ' The default "0~0" also appears as a choice value for index 1 and for index
                    ' 2, so this default is one of its own choices.
                    arrEnumWert(1) = "Bohrung÷0~0÷ ."
                    arrEnumWert(2) = "Welle÷0~0÷ ."
                    arrEnumWert(3) = "Min Wert÷1÷ ."
                    arrEnumWert(4) = "Max Wert÷1÷ ."
                    arrEnumWert(5) = "Klassifizierung÷0÷ ."
                    arrEnumWert(6) = "Anpassen der Anzeigeart÷3÷ ."
                    arrEnumWert(7) = "Klammern anzeigen÷False÷ ."
                    arrEnumWert(8) = "Bereich÷Ansicht÷ ."

                    ' Upper bound 79 covers twelve choices for index 0, ten each for 1 and 2,
                    ' eighteen each for 3 and 4, four for 5, three for 6, two for 7 and three for
                    ' 8. That makes 12+10+10+18+18+4+3+2+3 = 80 entries.
                    ReDim Preserve arrEnum(79)
                    ' Field 1 counts up from 0 to 11 in slot order here, so for index 0 the value
                    ' and the slot number coincide. That holds only for this block.
                    arrEnum(0) = "0÷0÷ Keine"
                    arrEnum(1) = "0÷1÷ Grundlegend"
                    arrEnum(2) = "0÷2÷ Zweiseitig"
                    arrEnum(3) = "0÷3÷ Limit"
                    arrEnum(4) = "0÷4÷ Symmetrisch +- MaxValue"
                    arrEnum(5) = "0÷5÷ Min"
                    arrEnum(6) = "0÷6÷ Max"
                    arrEnum(7) = "0÷7÷ Passung"
                    arrEnum(8) = "0÷8÷ Passung mit Toleranz"
                    arrEnum(9) = "0÷9÷ Passung nur Toleranz"
                    arrEnum(10) = "0÷10÷ swTolBLOCK"
                    arrEnum(11) = "0÷11÷ swTolGeneral"
                    ' Field 2 is the label " .", and it is returned with its leading space, so
                    ' this choice comes back as "F6÷ .".
                    arrEnum(12) = "1÷F6÷ ."
                    arrEnum(13) = "1÷G6÷ ."
                    arrEnum(14) = "1÷H6÷ ."
                    arrEnum(15) = "1÷F7÷ ."
                    arrEnum(16) = "1÷G7÷ ."
                    arrEnum(17) = "1÷H7÷ ."
                    arrEnum(18) = "1÷F8÷ ."
                    arrEnum(19) = "1÷G8÷ ."
                    arrEnum(20) = "1÷H8÷ ."
                    ' This entry has four fields, so only "0~0" and " nicht aktualisieren" reach
                    ' arrEnumWertA, and the trailing " ." is dropped.
                    arrEnum(21) = "1÷0~0÷ nicht aktualisieren÷ ."
                    arrEnum(22) = "2÷f6÷ ."
                    arrEnum(23) = "2÷g6÷ ."
                    arrEnum(24) = "2÷h6÷ ."
                    arrEnum(25) = "2÷f7÷ ."
                    arrEnum(26) = "2÷g7÷ ."
                    arrEnum(27) = "2÷h7÷ ."
                    arrEnum(28) = "2÷f8÷ ."
                    arrEnum(29) = "2÷g8÷ ."
                    arrEnum(30) = "2÷h8÷ ."
                    arrEnum(31) = "2÷0~0÷ nicht aktualisieren÷ ."
                    ' Field 1 here is decimal text with a point. CDbl below only ever sees field
                    ' 0, which is a whole number in every entry, so the current culture's decimal
                    ' separator never affects this table and "0.1" stays a string.
                    arrEnum(32) = "3÷0.1÷ ."
                    arrEnum(33) = "3÷0.2÷ ."
                    arrEnum(34) = "3÷0.3÷ ."
                    arrEnum(35) = "3÷0.4÷ ."
                    arrEnum(36) = "3÷0.5÷ ."
                    arrEnum(37) = "3÷0.6÷ ."
                    arrEnum(38) = "3÷0.7÷ ."
                    arrEnum(39) = "3÷0.8÷ ."
                    arrEnum(40) = "3÷1÷ ."
                    arrEnum(41) = "3÷2÷ ."
                    arrEnum(42) = "3÷3÷ ."
                    arrEnum(43) = "3÷4÷ ."
                    arrEnum(44) = "3÷5÷ ."
                    arrEnum(45) = "3÷6÷ ."
                    arrEnum(46) = "3÷7÷ ."
                    arrEnum(47) = "3÷8÷ ."
                    arrEnum(48) = "3÷9÷ ."
                    arrEnum(49) = "3÷10÷ ."
                    arrEnum(50) = "4÷0.1÷ ."
                    arrEnum(51) = "4÷0.2÷ ."
                    arrEnum(52) = "4÷0.3÷ ."
                    arrEnum(53) = "4÷0.4÷ ."
                    arrEnum(54) = "4÷0.5÷ ."
                    arrEnum(55) = "4÷0.6÷ ."
                    arrEnum(56) = "4÷0.7÷ ."
                    arrEnum(57) = "4÷0.8÷ ."
                    arrEnum(58) = "4÷1÷ ."
                    arrEnum(59) = "4÷2÷ ."
                    arrEnum(60) = "4÷3÷ ."
                    arrEnum(61) = "4÷4÷ ."
                    arrEnum(62) = "4÷5÷ ."
                    arrEnum(63) = "4÷6÷ ."
                    arrEnum(64) = "4÷7÷ ."
                    arrEnum(65) = "4÷8÷ ."
                    arrEnum(66) = "4÷9÷ ."
                    arrEnum(67) = "4÷10÷ ."
                    ' Index 5 has the values 0 to 3, and the default "0" is the first choice,
                    ' "Benutzerdefiniert".
                    arrEnum(68) = "5÷0÷ Benutzerdefiniert"
                    arrEnum(69) = "5÷1÷ Spielpassung"
                    arrEnum(70) = "5÷2÷ Übergangspassung"
                    arrEnum(71) = "5÷3÷ Übermaßpassung"
                    arrEnum(72) = "6÷1÷ Geschichtet mit Linienanzeige"
                    arrEnum(73) = "6÷2÷ Geschichtet ohne Linienanzeige"
                    arrEnum(74) = "6÷3÷ Linear"
                    arrEnum(75) = "7÷True÷ ."
                    arrEnum(76) = "7÷False÷ ."
                    arrEnum(77) = "8÷Ansicht÷ aktive Ansicht"
                    arrEnum(78) = "8÷Blatt÷ aktives Blatt"
                    arrEnum(79) = "8÷Dokument÷ aktives Dokument"
                ' Five text parameters, all with the default "0~0". Indices 0, 3 and 4 have only
                ' that one choice, while indices 1 and 2 get thirteen each: 1 + 13 + 13 + 1 + 1 =
                ' 29 entries, which fill slots 0 to 28 of the bound below.
                Case "Bemaßung Text"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(4)
                    arrEnumWert(0) = "Nur Text÷0~0÷ ."
                    arrEnumWert(1) = "Prefix÷0~0÷ ."
                    arrEnumWert(2) = "Suffix÷0~0÷ ."
                    arrEnumWert(3) = "Text oben÷0~0÷ ."
                    arrEnumWert(4) = "Text unten÷0~0÷ ."
                    ReDim Preserve arrEnum(28)
                    ' Duplicate choices in this list are not merged. The filter below returns them
                    ' in table order, so the same value can appear twice for one index.
                    arrEnum(0) = "0÷0~0÷ nicht aktualisieren÷ ."
                    ' Values like "<MOD-BOX>" are kept as text tokens; this method neither expands
                    ' nor checks them.
                    arrEnum(1) = "1÷<MOD-BOX>÷ ."
                    arrEnum(2) = "1÷<HOLE-SINK>÷ ."
                    arrEnum(3) = "1÷<HOLE-SPOT>÷ ."
                    arrEnum(4) = "1÷<MOD-DIAM>÷ ."
                    arrEnum(5) = "1÷<MOD-DEG>÷ ."
                    arrEnum(6) = "1÷<MOD-PM>÷ ."
                    arrEnum(7) = "1÷<MOD-CL>÷ ."
                    arrEnum(8) = "1÷<MOD-BOX>÷ ."
                    arrEnum(9) = "1÷<HOLE-SINK>÷ ."
                    arrEnum(10) = "1÷<HOLE-SPOT>÷ ."
                    arrEnum(11) = "1÷<HOLE-DEPTH>÷ ."
                    arrEnum(12) = "1÷x45<MOD-DEG>÷ ."
                    arrEnum(13) = "1÷0~0÷ nicht aktualisieren÷ ."
                    arrEnum(14) = "2÷<MOD-BOX>÷ ."
                    arrEnum(15) = "2÷<HOLE-SINK>÷ ."
                    arrEnum(16) = "2÷<HOLE-SPOT>÷ ."
                    arrEnum(17) = "2÷<MOD-DIAM>÷ ."
                    arrEnum(18) = "2÷<MOD-DEG>÷ ."
                    arrEnum(19) = "2÷<MOD-PM>÷ ."
                    arrEnum(20) = "2÷<MOD-CL>÷ ."
                    arrEnum(21) = "2÷<MOD-BOX>÷ ."
                    arrEnum(22) = "2÷<HOLE-SINK>÷ ."
                    arrEnum(23) = "2÷<HOLE-SPOT>÷ ."
                    arrEnum(24) = "2÷<HOLE-DEPTH>÷ ."
                    arrEnum(25) = "2÷x45<MOD-DEG>÷ ."
                    arrEnum(26) = "2÷0~0÷ nicht aktualisieren÷ ."
                    arrEnum(27) = "3÷0~0÷ nicht aktualisieren÷ ."
                    arrEnum(28) = "4÷0~0÷ nicht aktualisieren÷ ."
                ' Seven parameters. Index 0 has six choices, indices 1 to 5 have three each and
                ' index 6 has four, so 6 + 15 + 4 = 25 entries match bound 24. The defaults of
                ' indices 1 to 5 are "5", the first of their choices.
                Case "Bemaßung Pfeilseite"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(6)
                    arrEnumWert(0) = "Pfeilseite÷5÷ ."
                    ' Field 2 " %" is the info text, and arrEnumA keeps it as the third field, so
                    ' this entry comes back as "Anpassung A0÷5÷ %".
                    arrEnumWert(1) = "Anpassung A0÷5÷ %"
                    arrEnumWert(2) = "Anpassung A1÷5÷ %"
                    arrEnumWert(3) = "Anpassung A2÷5÷ %"
                    arrEnumWert(4) = "Anpassung A3÷5÷ %"
                    arrEnumWert(5) = "Anpassung A4÷5÷ %"
                    arrEnumWert(6) = "Bereich÷Blatt÷ ."
                    ReDim Preserve arrEnum(24)
                    ' Index 0 lists the six values 0 to 5, and the default "5" is the last of
                    ' them.
                    arrEnum(0) = "0÷0÷ Innen - Always inside"
                    arrEnum(1) = "0÷1÷ Außen - Always outside"
                    arrEnum(2) = "0÷2÷ Innen oder Außen (Auto)"
                    arrEnum(3) = "0÷3÷ Nach Dokument"
                    arrEnum(4) = "0÷4÷ Wie es ist"
                    arrEnum(5) = "0÷5÷ An Bemaßungswert und Ansichtmaßstab anpassen"

                    ' The blank lines between groups only separate blocks to the eye. The slots
                    ' are numbered without gaps, and the first field of each entry is what ties it
                    ' to its parameter.
                    arrEnum(6) = "1÷5÷ %"
                    arrEnum(7) = "1÷10÷ %"
                    arrEnum(8) = "1÷15÷ %"

                    arrEnum(9) = "2÷5÷ %"
                    arrEnum(10) = "2÷10÷ %"
                    arrEnum(11) = "2÷15÷ %"

                    arrEnum(12) = "3÷5÷ %"
                    arrEnum(13) = "3÷10÷ %"
                    arrEnum(14) = "3÷15÷ %"

                    arrEnum(15) = "4÷5÷ %"
                    arrEnum(16) = "4÷10÷ %"
                    arrEnum(17) = "4÷15÷ %"

                    arrEnum(18) = "5÷5÷ %"
                    arrEnum(19) = "5÷10÷ %"
                    arrEnum(20) = "5÷15÷ %"

                    ' Index 6 offers four ranges, including "Bemassung", while its default in
                    ' arrEnumWert(6) is "Blatt". Other commands offer three ranges or fewer for
                    ' "Bereich", so the set of ranges is chosen per command.
                    arrEnum(21) = "6÷Bemassung÷ active Bemaßung"
                    arrEnum(22) = "6÷Ansicht÷ active Ansicht"
                    arrEnum(23) = "6÷Blatt÷ actives Blatt"
                    arrEnum(24) = "6÷Dokument÷ actives Dokument"


                ' Two parameters: a centring flag with two choices and a range with four, giving
                ' six entries in slots 0 to 5.
                Case "Bemaßung Text zentrieren"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(1)
                    arrEnumWert(0) = "Zentriert÷True÷ ."
                    arrEnumWert(1) = "Bereich÷Blatt÷ ."
                    ReDim Preserve arrEnum(5)
                    arrEnum(0) = "0÷True÷ Zentriert"
                    arrEnum(1) = "0÷False÷ nicht Zentriert"
                    arrEnum(2) = "1÷Bemassung÷ active Bemaßung"
                    arrEnum(3) = "1÷Ansicht÷ aktive Ansicht"
                    arrEnum(4) = "1÷Blatt÷ aktives Blatt"
                    arrEnum(5) = "1÷Dokument÷ aktives Dokument"
                ' Four parameters. The two arrow lists, indices 1 and 2, repeat the same eleven
                ' values 0 to 10 with identical labels, so 2 + 11 + 11 + 4 = 28 entries fill bound
                ' 27.
                Case "Bemaßung Pfeile Typ"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(3)
                    arrEnumWert(0) = "UseDoc÷True÷ ."
                    arrEnumWert(1) = "Arrow1÷1÷ ."
                    arrEnumWert(2) = "Arrow2÷1÷ ."
                    arrEnumWert(3) = "Bereich÷Ansicht÷ ."

                    ReDim Preserve arrEnum(27)
                    ' The "UseDoc" switch has the same two choices, with the same labels, as in
                    ' "Bemaßung Genauigkeit".
                    arrEnum(0) = "0÷True÷ Dokumenteinstelung"
                    arrEnum(1) = "0÷False÷ nicht Dokumenteinstelung"
                    arrEnum(2) = "1÷0÷ No fill"
                    arrEnum(3) = "1÷1÷ Filled"
                    arrEnum(4) = "1÷2÷ Slash"
                    arrEnum(5) = "1÷3÷ Filled circle"
                    arrEnum(6) = "1÷4÷ No fill circle"
                    arrEnum(7) = "1÷5÷ Wide"
                    arrEnum(8) = "1÷6÷ ISO wide"
                    arrEnum(9) = "1÷7÷ GOST standard"
                    arrEnum(10) = "1÷8÷ Filled top only"
                    arrEnum(11) = "1÷9÷ Filled bottom only"
                    arrEnum(12) = "1÷10÷ None"
                    arrEnum(13) = "2÷0÷ No fill"
                    arrEnum(14) = "2÷1÷ Filled"
                    arrEnum(15) = "2÷2÷ Slash"
                    arrEnum(16) = "2÷3÷ Filled circle"
                    arrEnum(17) = "2÷4÷ No fill circle"
                    arrEnum(18) = "2÷5÷ Wide"
                    arrEnum(19) = "2÷6÷ ISO wide"
                    arrEnum(20) = "2÷7÷ GOST standard"
                    arrEnum(21) = "2÷8÷ Filled top only"
                    arrEnum(22) = "2÷9÷ Filled bottom only"
                    arrEnum(23) = "2÷10÷ None"
                    arrEnum(24) = "3÷Bemassung÷ active Bemaßung"
                    arrEnum(25) = "3÷Ansicht÷ active Ansicht"
                    arrEnum(26) = "3÷Blatt÷ actives Blatt"
                    arrEnum(27) = "3÷Dokument÷ actives Dokument"
                ' Six parameters. Indices 1 to 4 each list the values 0 to 7 plus "0~0", nine
                ' choices apiece, so 2 + 36 + 4 = 42 entries fill bound 41. Unlike most commands,
                ' the default range here is "Bemassung".
                Case "Bemaßung Genauigkeit"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(5)
                    arrEnumWert(0) = "UseDoc÷False÷ ."
                    arrEnumWert(1) = "Primary÷2÷ ."
                    arrEnumWert(2) = "Dual÷4÷ ."
                    arrEnumWert(3) = "PrimaryTol÷3÷ ."
                    arrEnumWert(4) = "DualTol÷6÷ ."
                    arrEnumWert(5) = "Bereich÷Bemassung÷ ."

                    ReDim Preserve arrEnum(41)
                    arrEnum(0) = "0÷True÷ Dokumenteinstelung"
                    arrEnum(1) = "0÷False÷ nicht Dokumenteinstelung"
                    ' Field 1 is the number of decimal places, and field 2 shows the matching step
                    ' as text. The value 2 carries the label "0.01", and the value 7 carries the
                    ' label "0.0000001".
                    arrEnum(2) = "1÷0÷0"
                    arrEnum(3) = "1÷1÷0.1"
                    arrEnum(4) = "1÷2÷0.01"
                    arrEnum(5) = "1÷3÷0.001"
                    arrEnum(6) = "1÷4÷0.0001"
                    arrEnum(7) = "1÷5÷0.00001"
                    arrEnum(8) = "1÷6÷0.000001"
                    arrEnum(9) = "1÷7÷0.0000001"
                    ' This choice has only three fields, so its label " nicht aktualisieren" has
                    ' no trailing " ." to drop, unlike the four-field versions in "Bemaßung
                    ' Toleranz".
                    arrEnum(10) = "1÷0~0÷ nicht aktualisieren"
                    arrEnum(11) = "2÷0÷0"
                    arrEnum(12) = "2÷1÷0.1"
                    arrEnum(13) = "2÷2÷0.01"
                    arrEnum(14) = "2÷3÷0.001"
                    arrEnum(15) = "2÷4÷0.0001"
                    arrEnum(16) = "2÷5÷0.00001"
                    arrEnum(17) = "2÷6÷0.000001"
                    arrEnum(18) = "2÷7÷0.0000001"
                    arrEnum(19) = "2÷0~0÷ nicht aktualisieren"
                    arrEnum(20) = "3÷0÷0"
                    arrEnum(21) = "3÷1÷0.1"
                    arrEnum(22) = "3÷2÷0.01"
                    arrEnum(23) = "3÷3÷0.001"
                    arrEnum(24) = "3÷4÷0.0001"
                    arrEnum(25) = "3÷5÷0.00001"
                    arrEnum(26) = "3÷6÷0.000001"
                    arrEnum(27) = "3÷7÷0.0000001"
                    arrEnum(28) = "3÷0~0÷ nicht aktualisieren"
                    arrEnum(29) = "4÷0÷0"
                    arrEnum(30) = "4÷1÷0.1"
                    arrEnum(31) = "4÷2÷0.01"
                    arrEnum(32) = "4÷3÷0.001"
                    arrEnum(33) = "4÷4÷0.0001"
                    arrEnum(34) = "4÷5÷0.00001"
                    arrEnum(35) = "4÷6÷0.000001"
                    arrEnum(36) = "4÷7÷0.0000001"
                    arrEnum(37) = "4÷0~0÷ nicht aktualisieren"

                    arrEnum(38) = "5÷Bemassung÷ aktive Bemassung"
                    arrEnum(39) = "5÷Ansicht÷ aktive Ansicht"
                    arrEnum(40) = "5÷Blatt÷ aktives Blatt"
                    arrEnum(41) = "5÷Dokument÷ aktives Dokument"
                ' Three parameters with two choices each, six entries in slots 0 to 5. The
                ' defaults "True", "Im zuletzt verwendeten Ordner" and "True" each appear as a
                ' value in their own choice list.
                Case "Dokument speichern unter"
                    ' The flags differ per command and are passed through as-is. Nothing in this
                    ' method reads them.
                    arrTyp = {"Yes", "Yes", "No"}
                    ReDim Preserve arrEnumWert(2)
                    arrEnumWert(0) = "Zeichnung speichern÷True÷ ."
                    arrEnumWert(1) = "Speichern in÷Im zuletzt verwendeten Ordner÷ ."
                    arrEnumWert(2) = "Nur schreibgeschutzte Dokumente÷True÷ ."

                    ReDim Preserve arrEnum(5)
                    arrEnum(0) = "0÷True÷ Zeichnung speichern"
                    arrEnum(1) = "0÷False÷ Zeichnung nicht speichern"
                    arrEnum(2) = "1÷In demselben Ordner÷ ."
                    arrEnum(3) = "1÷Im zuletzt verwendeten Ordner÷ ."
                    arrEnum(4) = "2÷True÷ schreibgeschutzte Dokumente speichern"
                    arrEnum(5) = "2÷False÷ schreibgeschutzte Dokumente nicht speichern"
                ' Seven parameters. Indices 0 to 5 get two choices each and index 6 gets three, so
                ' 12 + 3 = 15 entries fill bound 14. The default of index 6 is "1", the first of
                ' its three values.
                Case "Dokument Anzeigestatus Normteile"
                    arrTyp = {"No", "Yes", "No"}
                    ReDim Preserve arrEnumWert(6)
                    arrEnumWert(0) = "Andere Anzeigestatus löschen÷True÷ ."
                    arrEnumWert(1) = "Unterbaugruppe bearbeiten÷False÷ ."
                    arrEnumWert(2) = "IsFastener÷True÷ ."
                    arrEnumWert(3) = "Anzeigestatus 1÷normal÷ ."
                    arrEnumWert(4) = "Anzeigestatus 2÷ohne normteile muster÷ ."
                    arrEnumWert(5) = "Anzeigestatus 3÷ohne normteile÷ ."
                    arrEnumWert(6) = "Anzeigestatus Aktiv÷1÷ ."

                    ReDim Preserve arrEnum(14)
                    ' Here the labels follow the separator with no leading space, unlike most
                    ' entries, and they are returned that way.
                    arrEnum(0) = "0÷True÷Andere Anzeigestatus löschen"
                    arrEnum(1) = "0÷False÷Andere Anzeigestatus nicht  löschen"
                    arrEnum(2) = "1÷True÷Unterbaugruppe bearbeiten"
                    arrEnum(3) = "1÷False÷Unterbaugruppe nicht bearbeiten"
                    arrEnum(4) = "2÷True÷IsFastener Teile einbeziehen"
                    arrEnum(5) = "2÷False÷IsFastener Teile nicht einbeziehen"
                    ' For indices 3 to 5, one choice is the default name and the other is "0~0".
                    ' Each list therefore offers exactly the default text or the no-update marker.
                    arrEnum(6) = "3÷normal÷ Text unten schreiben um zu ändern"
                    arrEnum(7) = "3÷0~0÷ nicht aktualisieren"
                    arrEnum(8) = "4÷ohne normteile muster÷ Text unten schreiben um zu ändern"
                    arrEnum(9) = "4÷0~0÷ nicht aktualisieren"
                    arrEnum(10) = "5÷ohne normteile÷ Text unten schreiben um zu ändern"
                    arrEnum(11) = "5÷0~0÷ nicht aktualisieren"
                    arrEnum(12) = "6÷1÷ Anzeigestatus 1 Aktiv"
                    arrEnum(13) = "6÷2÷ Anzeigestatus 2 Aktiv"
                    arrEnum(14) = "6÷3÷ Anzeigestatus 3 Aktiv"
                ' One range parameter with two choices. This command has no "Ansicht" option, and
                ' its default "Blatt" is the first choice.
                Case "Dokument Zeichnung Struktur"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(0)
                    arrEnumWert(0) = "Bereich÷Blatt÷ ."

                    ReDim Preserve arrEnum(1)
                    arrEnum(0) = "0÷Blatt÷ aktives Blatt"
                    arrEnum(1) = "0÷Dokument÷ aktives Dokument"
                Case "Dokument ExcludeFromCutList"
                    ' The flags "Yes", "No", "No" are the same as those of "GewindeSpeichern".
                    arrTyp = {"Yes", "No", "No"}
                    ReDim Preserve arrEnumWert(0)
                    ' This entry has four fields, and arrEnumA keeps only the first three. The
                    ' result is "ExcludeFromCutList÷Nicht zu konfigurieren÷True", without the
                    ' trailing " .".
                    arrEnumWert(0) = "ExcludeFromCutList÷Nicht zu konfigurieren÷True÷ ."

                    ReDim Preserve arrEnum(0)
                    ' This is the only choice for index 0. Its value "Nicht zu konfigurieren"
                    ' equals field 1 of the default entry above, and its label is " .".
                    arrEnum(0) = "0÷Nicht zu konfigurieren÷ ."

                ' Seven parameters. The choices number 1 + 7 + 7 + 7 + 4 + 4 + 2 = 32, which fills
                ' bound 31. The range parameter here offers only "Ansicht" and "Blatt".
                Case "Dokument Blatt einstellen"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(6)
                    ' This entry has exactly three fields, so its info text " nicht aktualisieren"
                    ' is kept whole in arrEnumA.
                    arrEnumWert(0) = "Blattname÷0~0÷ nicht aktualisieren"
                    ' The sheet and template size defaults "3" equal the values labelled A3 in the
                    ' choice lists of indices 1 and 2.
                    arrEnumWert(1) = "Blatt Grosse÷3÷ ."
                    arrEnumWert(2) = "Vorlage Grosse÷3÷ ."
                    ' The Settings value is spliced into the "÷" format as field 1. If it contained
                    ' "÷" itself, the fields after it would shift.
                    arrEnumWert(3) = "Blatt Vorlage÷" & Settings.VorlageA3 & "÷ ."
                    arrEnumWert(4) = "Blattmaßstab anpassen÷True÷ ."
                    arrEnumWert(5) = "Ansichtmaßstab anpassen÷True÷ ."
                    arrEnumWert(6) = "Bereich÷Blatt÷ ."
                    ReDim Preserve arrEnum(31)
                    arrEnum(0) = "0÷0~0÷ nicht aktualisieren"
                    ' Index 1 lists the values 0 to 5 and then 100, seven choices in all. Index 2
                    ' repeats the same values with "Vorlage" labels.
                    arrEnum(1) = "1÷0÷ Blatt A0"
                    arrEnum(2) = "1÷1÷ Blatt A1"
                    arrEnum(3) = "1÷2÷ Blatt A2"
                    arrEnum(4) = "1÷3÷ Blatt A3"
                    arrEnum(5) = "1÷4÷ Blatt A4"
                    arrEnum(6) = "1÷5÷ Blatt A4 Vertikal"
                    ' The value "100" is returned as text like the others; nothing here ties it to
                    ' the range 0 to 5 above.
                    arrEnum(7) = "1÷100÷ nicht aktualisieren"
                    arrEnum(8) = "2÷0÷ Vorlage A0"
                    arrEnum(9) = "2÷1÷ Vorlage A1"
                    arrEnum(10) = "2÷2÷ Vorlage A2"
                    arrEnum(11) = "2÷3÷ Vorlage A3"
                    arrEnum(12) = "2÷4÷ Vorlage A4"
                    arrEnum(13) = "2÷5÷ Vorlage A4 Vertikal"
                    arrEnum(14) = "2÷100÷ nicht aktualisieren"
                    ' These entries read Settings at call time, so the choices reflect the values
                    ' current when the method runs.
                    arrEnum(15) = "3÷" & Settings.VorlageA0 & "÷ ."
                    ' The Settings members are read in the order VorlageA0 to VorlageA3, then
                    ' VorlageA4_H and VorlageA4_V, followed by the no-update marker, seven choices
                    ' in all for index 3.
                    arrEnum(16) = "3÷" & Settings.VorlageA1 & "÷ ."
                    arrEnum(17) = "3÷" & Settings.VorlageA2 & "÷ ."
                    arrEnum(18) = "3÷" & Settings.VorlageA3 & "÷ ."
                    arrEnum(19) = "3÷" & Settings.VorlageA4_H & "÷ ."
                    arrEnum(20) = "3÷" & Settings.VorlageA4_V & "÷ ."
                    arrEnum(21) = "3÷0~0÷ nicht aktualisieren"
                    ' Besides "True" and "False", indices 4 and 5 offer the texts "Vergr" and
                    ' "Verkl", so these two parameters are not two-valued switches.
                    arrEnum(22) = "4÷True÷ Automatisch vergrößern oder verkleinern"
                    arrEnum(23) = "4÷False÷ Blattmaßstab nicht anpassen"
                    arrEnum(24) = "4÷Vergr÷ Blattmaßstab  vergrößern"
                    arrEnum(25) = "4÷Verkl÷ Blattmaßstab verkleinern"
                    arrEnum(26) = "5÷True÷ Automatisch vergrößern oder verkleinern (Benutzerdefinierter Maßstab)"
                    ' The value field is "Fals " exactly as written. Values are not trimmed or
                    ' normalised here.
                    arrEnum(27) = "5÷Fals ÷ Ansichtmaßstab nicht anpassen (Benutzerdefinierter Maßstab)"
                    arrEnum(28) = "5÷Vergr÷ Ansichtmaßstab  vergrößern (Benutzerdefinierter Maßstab)"
                    arrEnum(29) = "5÷Verkl÷ Ansichtmaßstab verkleinern (Benutzerdefinierter Maßstab)"
                    arrEnum(30) = "6÷Ansicht÷ aktive Ansicht"
                    arrEnum(31) = "6÷Blatt÷ aktives Blatt"

                ' Twenty-seven visibility switches and no hand-written choice list; the loop below
                ' generates the same three choices for each index. Field 2 of each default holds a
                ' number kept as text, and arrEnumA passes it on unchanged.
                Case "Dokument ausblenden einblenden"
                    ' Every flag is "Yes", both for this command and for the four commands after
                    ' it.
                    arrTyp = {"Yes", "Yes", "Yes"}
                    ' Upper bound 26 gives 27 parameters. The generated arrEnum below must contain
                    ' exactly three entries per parameter.
                    ReDim Preserve arrEnumWert(26)
                    arrEnumWert(0) = "Komponentenbeschriftungen÷False÷575"
                    arrEnumWert(1) = "Beschriftungen oberster Ebene÷False÷197"
                    arrEnumWert(2) = "Achsen÷False÷4"
                    arrEnumWert(3) = "Temporäre Achsen÷False÷7"
                    arrEnumWert(4) = "Kameras÷False÷314"
                    arrEnumWert(5) = "Massenmittelpunkt÷False÷529"
                    arrEnumWert(6) = "Begranzungsrahmen÷False÷684"
                    arrEnumWert(7) = "Koordinatensysteme÷False÷13"
                    arrEnumWert(8) = "Bezugselemente-Referenzrahmen÷False÷618"
                    arrEnumWert(9) = "Kurven÷False÷195"
                    arrEnumWert(10) = "Bemaßungsnamen÷False÷76"
                    arrEnumWert(11) = "Beleuchtung÷False÷313"
                    arrEnumWert(12) = "Ursprünge÷False÷6"
                    arrEnumWert(13) = "Ebene÷False÷5"
                    arrEnumWert(14) = "Aktivierte Schnittebenen÷False÷374"
                    arrEnumWert(15) = "Punkte÷False÷219"
                    arrEnumWert(16) = "Leitungsführungspunkte÷False÷19"
                    arrEnumWert(17) = "Skizzen÷True÷196"
                    arrEnumWert(18) = "Skizzenbemaßungen÷True÷616"
                    arrEnumWert(19) = "Sketch Planes÷False÷664"
                    arrEnumWert(20) = "Skizzenbeziehungen÷True÷229"
                    arrEnumWert(21) = "Schweißnaht÷False÷665"
                    ' This entry is identical to the one above it. The two stay separate
                    ' parameters at positions 21 and 22, and each still gets its own three
                    ' generated choices.
                    arrEnumWert(22) = "Schweißnaht÷False÷665"
                    arrEnumWert(23) = "Fehler bei Beschriftungsverknüpfung÷False÷347"
                    arrEnumWert(24) = "Verknüpfungsvariablen Beschriftung÷False÷348"
                    arrEnumWert(25) = "Markierungen÷False÷662"
                    arrEnumWert(26) = "Grid÷False÷57"

                    ' 27 parameters × 3 choices = 81 entries, so the upper bound is 80. If
                    ' arrEnumWert grows, both this bound and the loop limit must change with it.
                    ReDim Preserve arrEnum(80)
                    ' CStr(i) writes the index as plain digits, so the first field of each
                    ' generated entry parses back to i in the CDbl comparison below. For i = 12
                    ' the entries read "12÷0~0÷…", "12÷True÷…" and "12÷False÷…".
                    For i As Integer = 0 To 26
                        ' Choice slots for parameter i start at 3 × i. For example, i = 26 writes
                        ' slots 78, 79 and 80, which is the last one.
                        Dim o As Integer = 3 * i
                        ' The "0~0" value is passed through like any other value, and nothing in
                        ' this method interprets it.
                        arrEnum(o) = CStr(i) & "÷0~0÷ nicht aktualisieren"
                        ' Each step moves o to the next slot inside the three-slot block of
                        ' parameter i, so the choices always come in the order no-update, True,
                        ' False.
                        o += 1
                        arrEnum(o) = CStr(i) & "÷True÷ einblenden"
                        o += 1
                        arrEnum(o) = CStr(i) & "÷False÷ ausblenden"
                    Next
                ' One parameter with two choices, and all three flags are "Yes" as in the command
                ' above.
                Case "Dokument Einblenden Alles"
                    arrTyp = {"Yes", "Yes", "Yes"}
                    ReDim Preserve arrEnumWert(0)
                    arrEnumWert(0) = "Einblenden Alles÷True÷ ."

                    ReDim Preserve arrEnum(1)
                    arrEnum(0) = "0÷True÷ Einblenden Alles"
                    arrEnum(1) = "0÷False÷ Ausblenden Alles"
                ' Sixteen parameters and 49 choices. Indices 0 to 5 have two each, indices 7, 11,
                ' 13 and 15 have six each, index 9 has eight, and indices 6, 8, 10, 12 and 14 have
                ' one each: 12 + 24 + 8 + 5 = 49, which fills bound 48.
                Case "Dokument Eigenschaften"
                    arrTyp = {"Yes", "Yes", "Yes"}
                    ReDim Preserve arrEnumWert(15)
                    arrEnumWert(0) = "Konfiguration-Alle÷True÷ ."
                    arrEnumWert(1) = "Konfiguration-abgeleitete÷False÷ ."
                    arrEnumWert(2) = "Konfiguration-Benutzerdefiniert÷False÷ ."
                    arrEnumWert(3) = "Konfiguration-Standard÷False÷ ."
                    arrEnumWert(4) = "Abgeleitete-StandardSM-FLAT-PATTERN÷False÷ ."
                    arrEnumWert(5) = "Konfigurationen÷0~0÷ ."
                    arrEnumWert(6) = "Eigenschaften Name÷GrundMakro÷ ."
                    ' The default "30" equals the value of the choice labelled "Text" for index 7.
                    ' It is also the field type number that ModDocArtAuto passes to EigAdd3.
                    arrEnumWert(7) = "DataTyp÷30÷ ."
                    ' Leading and trailing spaces in values such as "   Material: " are kept,
                    ' because no field is trimmed.
                    arrEnumWert(8) = "Text1÷   Material: ÷ ."
                    arrEnumWert(9) = "Wert1÷SW-Material@÷ ."
                    arrEnumWert(10) = "Text2÷---÷ ."
                    arrEnumWert(11) = "Wert2÷0~0÷ ."
                    arrEnumWert(12) = "Text3÷Gewicht: ÷ ."
                    arrEnumWert(13) = "Wert3÷SW-Mass@÷ ."
                    arrEnumWert(14) = "Text4÷0~0÷ ."
                    arrEnumWert(15) = "Wert4÷0~0÷ ."

                    ReDim Preserve arrEnum(48)
                    ' Indices 0 to 4 list "True" and "False" with the same label text, so only the
                    ' value tells the two choices apart.
                    arrEnum(0) = "0÷True÷ Alle"
                    arrEnum(1) = "0÷False÷ Alle"
                    arrEnum(2) = "1÷True÷ Alle - abgeleitete"
                    arrEnum(3) = "1÷False÷ Alle - abgeleitete"
                    arrEnum(4) = "2÷True÷ Benutzerdefinierte"
                    arrEnum(5) = "2÷False÷ Benutzerdefiniert"
                    arrEnum(6) = "3÷True÷ Standard"
                    arrEnum(7) = "3÷False÷ Standard"
                    arrEnum(8) = "4÷True÷ StandardSM-FLAT - PATTERN (Blechteile)"
                    arrEnum(9) = "4÷False÷ StandardSM-FLAT - PATTERN (Blechteile)"
                    arrEnum(10) = "5÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arrEnum(11) = "5÷AktKonf÷ Nur aktive Konfiguration"
                    arrEnum(12) = "6÷0~0÷ nicht aktualisieren oder unten schreiben"
                    ' The type numbers are text here. CDbl is applied only to the leading "7",
                    ' never to the value.
                    arrEnum(13) = "7÷64÷ Datum"
                    arrEnum(14) = "7÷5÷ Nummer doppelt"
                    arrEnum(15) = "7÷3÷ Nummer"
                    arrEnum(16) = "7÷30÷ Text"
                    arrEnum(17) = "7÷0÷ nicht definiert"
                    arrEnum(18) = "7÷11÷ YesOrNo"
                    arrEnum(19) = "8÷0~0÷ Text-1 nicht aktualisieren oder unten schreiben"
                    ' The first choice for index 9 is "0~0", labelled "nicht eingeben". The value
                    ' "Dicke" stands beside the "SW-...@" texts as a plain string.
                    arrEnum(20) = "9÷0~0÷ nicht eingeben"
                    arrEnum(21) = "9÷ActDocName÷ Dokumentname"
                    arrEnum(22) = "9÷Dicke÷ nur Blechteile"
                    arrEnum(23) = "9÷SW-Density@÷ ."
                    arrEnum(24) = "9÷SW-Mass@÷ ."
                    arrEnum(25) = "9÷SW-Material@÷ ."
                    arrEnum(26) = "9÷SW-SurfaceArea@÷ ."
                    arrEnum(27) = "9÷SW-Volume@÷ ."

                    ' Indices 10, 12 and 14 have a single no-update choice each, while 11, 13 and
                    ' 15 repeat the same six value texts. Only index 9 also offers "ActDocName"
                    ' and "SW-Volume@".
                    arrEnum(28) = "10÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arrEnum(29) = "11÷0~0÷ nicht eingeben"
                    arrEnum(30) = "11÷Dicke÷ ."
                    arrEnum(31) = "11÷SW-Density@÷ ."
                    arrEnum(32) = "11÷SW-Mass@÷ ."
                    arrEnum(33) = "11÷SW-Material@÷ ."
                    arrEnum(34) = "11÷SW-SurfaceArea@÷ ."

                    arrEnum(35) = "12÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arrEnum(36) = "13÷0~0÷ nicht eingeben"
                    arrEnum(37) = "13÷Dicke÷ ."
                    arrEnum(38) = "13÷SW-Density@÷ ."
                    arrEnum(39) = "13÷SW-Mass@÷ ."
                    arrEnum(40) = "13÷SW-Material@÷ ."
                    arrEnum(41) = "13÷SW-SurfaceArea@÷ ."

                    arrEnum(42) = "14÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arrEnum(43) = "15÷0~0÷ nicht eingeben"
                    arrEnum(44) = "15÷Dicke÷ ."
                    arrEnum(45) = "15÷SW-Density@÷ ."
                    arrEnum(46) = "15÷SW-Mass@÷ ."
                    arrEnum(47) = "15÷SW-Material@÷ ."
                    arrEnum(48) = "15÷SW-SurfaceArea@÷ ."
                ' Nine parameters. Indices 0 to 5 repeat the choices of "Dokument Eigenschaften"
                ' with the same values and labels, followed by three table names and two switches:
                ' 12 + 3 + 2 + 2 = 19 entries, bound 18.
                Case "Dokument Eigenschaften aus Tabelle"
                    arrTyp = {"Yes", "Yes", "Yes"}
                    ReDim Preserve arrEnumWert(8)
                    arrEnumWert(0) = "Konfiguration-Alle÷True÷ ."
                    arrEnumWert(1) = "Konfiguration-abgeleitete÷False÷ ."
                    arrEnumWert(2) = "Konfiguration-Benutzerdefiniert÷False÷ ."
                    arrEnumWert(3) = "Konfiguration-Standard÷False÷ ."
                    arrEnumWert(4) = "Abgeleitete-StandardSM-FLAT-PATTERN÷False÷ ."
                    arrEnumWert(5) = "Konfigurationen÷0~0÷ ."
                    arrEnumWert(6) = "Tabellenname÷Tabelle A÷ ."
                    arrEnumWert(7) = "Werte überschreiben÷True÷ ."
                    arrEnumWert(8) = "Andere Eigenschaften löschen÷True÷ ."

                    ReDim Preserve arrEnum(18)
                    arrEnum(0) = "0÷True÷ Alle"
                    arrEnum(1) = "0÷False÷ Alle"
                    arrEnum(2) = "1÷True÷ Alle - abgeleitete"
                    arrEnum(3) = "1÷False÷ Alle - abgeleitete"
                    arrEnum(4) = "2÷True÷ Benutzerdefinierte"
                    arrEnum(5) = "2÷False÷ Benutzerdefiniert"
                    arrEnum(6) = "3÷True÷ Standard"
                    arrEnum(7) = "3÷False÷ Standard"
                    arrEnum(8) = "4÷True÷ StandardSM-FLAT - PATTERN (Blechteile)"
                    arrEnum(9) = "4÷False÷ StandardSM-FLAT - PATTERN (Blechteile)"
                    arrEnum(10) = "5÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arrEnum(11) = "5÷AktKonf÷ Nur aktive Konfiguration"
                    ' The index 6 choices are the fixed names "Tabelle A" to "Tabelle C", and the
                    ' default "Tabelle A" is the first.
                    arrEnum(12) = "6÷Tabelle A÷ ."
                    arrEnum(13) = "6÷Tabelle B÷ ."
                    arrEnum(14) = "6÷Tabelle C÷ ."
                    ' These four entries carry a trailing " ." field that the choice loop drops,
                    ' so this one comes back for index 7 as "True÷ Vorhandene Eigenschaften
                    ' überschreiben".
                    arrEnum(15) = "7÷True÷ Vorhandene Eigenschaften überschreiben÷ ."
                    arrEnum(16) = "7÷False÷ Vorhandene Eigenschaften nicht überschreiben÷ ."
                    arrEnum(17) = "8÷True÷ Andere Eigenschaften löschen÷ ."
                    arrEnum(18) = "8÷False÷ Andere Eigenschaften nicht löschen÷ ."
                ' Here the default value "0" is not among the choices, because the single choice
                ' offers "100".
                Case "SetUserPreferenceInteger"
                    arrTyp = {"Yes", "Yes", "Yes"}
                    ReDim Preserve arrEnumWert(0)
                    arrEnumWert(0) = "swLineFontTangentEdgesStyle÷0÷ ."

                    ReDim Preserve arrEnum(0)
                    arrEnum(0) = "0÷100÷ Set 100"
                Case "Komponente der Baugruppe speichern"
                    ' The flags "No", "Yes", "No" are the same as those of "Dokument Anzeigestatus
                    ' Normteile".
                    arrTyp = {"No", "Yes", "No"}
                    ReDim Preserve arrEnumWert(0)
                    arrEnumWert(0) = "Ordner aktualisieren÷True÷ ."

                    ReDim Preserve arrEnum(1)
                    ' The value field here is "True " with a trailing space, and it is returned
                    ' as-is.
                    arrEnum(0) = "0÷True ÷ Ordner aktualisieren"
                    ' The label begins with two spaces after the separator, and both remain in
                    ' arrEnumWertA as "False ÷  Ordner nicht aktualisieren".
                    arrEnum(1) = "0÷False ÷  Ordner nicht aktualisieren"
                Case "GewindeSpeichern"
                    arrTyp = {"Yes", "No", "No"}
                    ReDim Preserve arrEnumWert(1)
                    arrEnumWert(0) = "STEP 3D÷True÷ ."
                    arrEnumWert(1) = "PDF 2D÷True÷ ."

                    ReDim Preserve arrEnum(3)
                    ' The value "True " has a trailing space, while the default in arrEnumWert(0)
                    ' is "True" without one, so the two texts differ by that space. Nothing in
                    ' this method reconciles them.
                    arrEnum(0) = "0÷True ÷ STEP speichern"
                    arrEnum(1) = "0÷False ÷ STEP nicht  speichern"
                    arrEnum(2) = "1÷True ÷ PDF 2D speichern"
                    arrEnum(3) = "1÷False ÷ PDF 2D nicht  speichern"
                ' Two parameters whose default is "-x-", the same marker that ModDocArtAuto writes
                ' when it finds no sheet-metal feature. The flags match those of "Dokument
                ' speichern unter".
                Case "Modelldokumentart"
                    arrTyp = {"Yes", "Yes", "No"}
                    ReDim Preserve arrEnumWert(1)
                    arrEnumWert(0) = "Eigenschaften÷-x-÷ ."
                    arrEnumWert(1) = "Eigenschaften Blechdicke÷-x-÷ ."

                ' One range parameter with three choices, and the default "Blatt" is the middle
                ' one.
                Case "Stückliste mit Ansichten verbinden"
                    arrTyp = {"No", "No", "Yes"}
                    ReDim Preserve arrEnumWert(0)
                    arrEnumWert(0) = "Bereich÷Blatt÷ ."

                    ReDim Preserve arrEnum(2)
                    arrEnum(0) = "0÷Ansicht÷ active Ansicht"
                    arrEnum(1) = "0÷Blatt÷ actives Blatt"
                    arrEnum(2) = "0÷Dokument÷ actives Dokument"
                ' Seventeen parameters and 62 choices, bound 61. Indices 1 and 2 list values
                ' labelled "x Breite" and "x Höhe", index 6 takes three table templates from
                ' Settings, and indices 15 and 16 have six position expressions each.
                Case "Stückliste Einfügen"
                    arrTyp = {"No", "No", "Yes"}
                    ' Bound 16 gives seventeen parameters, the second longest list here after the
                    ' visibility command.
                    ReDim Preserve arrEnumWert(16)
                    arrEnumWert(0) = "Ankerpunkt verwenden÷True÷ ."
                    arrEnumWert(1) = "Pos-X÷0÷ ."
                    arrEnumWert(2) = "Pos-Y÷0÷ ."
                    arrEnumWert(3) = "AnchorType÷2÷ ."
                    arrEnumWert(4) = "Stückliste Type÷2÷ ."
                    arrEnumWert(5) = "Configuration÷Ansicht÷ ."
                    ' The default template comes from Settings.StListeA, which is also the first
                    ' of the three template choices for index 6.
                    arrEnumWert(6) = "TableTemplate÷" & Settings.StListeA & "÷ ."
                    arrEnumWert(7) = "Hidden÷False÷ ."
                    arrEnumWert(8) = "Nummerierung÷1÷ ."
                    arrEnumWert(9) = "Detaillierte Schnittliste÷False÷ ."
                    arrEnumWert(10) = "Baugruppenanordnung folgen÷True÷ ."
                    arrEnumWert(11) = "Als eine Positionsnummer anzeigen÷True÷ ."
                    arrEnumWert(12) = "Vorhandene Stückliste löschen÷True÷ ."
                    arrEnumWert(13) = "Bereich÷Blatt÷ ."
                    arrEnumWert(14) = "Alle Ansichte÷True÷ ."
                    ' Values such as "Width-0.01" are plain text here and are not evaluated by
                    ' this method.
                    arrEnumWert(15) = "AnchorX÷Width-0.01÷ ."
                    arrEnumWert(16) = "AnchorY÷Height-0.01÷ ."

                    ReDim Preserve arrEnum(61)
                    arrEnum(0) = "0÷True÷ Ankerpunkt verwenden"
                    arrEnum(1) = "0÷False÷ Ankerpunkt nicht verwenden"
                    arrEnum(2) = "1÷0÷ x Breite"
                    arrEnum(3) = "1÷0.2÷ x Breite"
                    arrEnum(4) = "1÷0.4÷ x Breite"
                    arrEnum(5) = "1÷0.6÷ x Breite"
                    arrEnum(6) = "1÷0.8÷ x Breite"
                    arrEnum(7) = "1÷0.9÷ x Breite"
                    arrEnum(8) = "1÷0.95÷ x Breite"
                    arrEnum(9) = "1÷1.05÷ x Breite"
                    arrEnum(10) = "1÷1.1÷ x Breite"
                    arrEnum(11) = "2÷0÷ x Höhe"
                    arrEnum(12) = "2÷0.1÷ x Höhe"
                    arrEnum(13) = "2÷0.2÷ x Höhe"
                    arrEnum(14) = "2÷0.4÷ x Höhe"
                    arrEnum(15) = "2÷0.5÷ x Höhe"
                    arrEnum(16) = "2÷0.6÷ x Höhe"
                    arrEnum(17) = "2÷0.8÷ x Höhe"
                    arrEnum(18) = "2÷0.9÷ x Höhe"
                    arrEnum(19) = "2÷0.95÷ x Höhe"
                    ' Index 3 uses the values 1 to 4 for the corners. The default "2" is the
                    ' choice labelled "TopRight".
                    arrEnum(20) = "3÷1÷ TopLeft"
                    arrEnum(21) = "3÷2÷ TopRight"
                    arrEnum(22) = "3÷3÷ BottomLeft"
                    arrEnum(23) = "3÷4÷ BottomRight"
                    arrEnum(24) = "4÷1÷ Nur Teile"
                    arrEnum(25) = "4÷2÷ Nur oberste Ebene"
                    arrEnum(26) = "4÷3÷ Mit Einzug"
                    arrEnum(27) = "5÷Ansicht÷ Konfiguration von der aktiven Ansicht"
                    arrEnum(28) = "6÷" & Settings.StListeA & "÷ ."
                    arrEnum(29) = "6÷" & Settings.StListeB & "÷ ."
                    arrEnum(30) = "6÷" & Settings.StListeC & "÷ ."
                    arrEnum(31) = "7÷True÷ ausgeblendet"
                    arrEnum(32) = "7÷False÷ nicht ausgeblendet"
                    ' Index 8 has the values 0 to 3, and the default "1" is "Detaillierte
                    ' Nummerierung".
                    arrEnum(33) = "8÷0÷ Keine Nummerierung"
                    arrEnum(34) = "8÷1÷ Detaillierte Nummerierung"
                    arrEnum(35) = "8÷2÷ Grobnummerierung"
                    arrEnum(36) = "8÷3÷ IndentedBOMNotSet"
                    arrEnum(37) = "9÷True÷ mit Detaillierte Schnittliste"
                    arrEnum(38) = "9÷False÷ ohne Detaillierte Schnittliste"
                    arrEnum(39) = "10÷True÷ folgen"
                    arrEnum(40) = "10÷False÷ nicht folgen"
                    arrEnum(41) = "11÷True÷ eine Positionsnummer"
                    arrEnum(42) = "11÷False÷ verschiedene Positionsnummer"
                    arrEnum(43) = "12÷True÷ andere Stückliste löschen"
                    arrEnum(44) = "12÷False÷ andere Stückliste nicht löschen"
                    arrEnum(45) = "13÷Ansicht÷ aktive Ansicht"
                    arrEnum(46) = "13÷Blatt÷ Aktives Blatt"
                    arrEnum(47) = "13÷Dokument÷ Aktives Dokument"
                    arrEnum(48) = "14÷True÷ Alle Ansichte mit Stückliste verknüpfen"
                    arrEnum(49) = "14÷False÷ Ansichte mit Stückliste nicht verknüpfen"
                    ' Each position text combines a base word or 0 with an offset, such as
                    ' "Width*0.95". The whole expression is returned as one text value.
                    arrEnum(50) = "15÷0-0.01÷ Position"
                    arrEnum(51) = "15÷0+0.01÷ Position"
                    arrEnum(52) = "15÷Width-0.01÷ Position"
                    arrEnum(53) = "15÷Width+0.01÷ Position"
                    arrEnum(54) = "15÷Width*0.05÷ Position"
                    arrEnum(55) = "15÷Width*0.95÷ Position"
                    arrEnum(56) = "16÷0-0.01÷ Position"
                    arrEnum(57) = "16÷0+0.01÷ Position"
                    arrEnum(58) = "16÷Height-0.01÷ Position"
                    arrEnum(59) = "16÷Height+0.01÷ Position"
                    arrEnum(60) = "16÷Height*0.01÷ Position"
                    arrEnum(61) = "16÷Height*0.95÷ Position"
                Case Else
                    ' The message shows the unknown name. The method then returns before arrTypA,
                    ' arrEnumA or arrEnumWertA are assigned.
                    MessageBox.Show("Kommandname ist falsch!   " & vbCrLf & ComName)
                    Exit Sub
            End Select
            ' arrTyp is set in every Case that reaches this line. Case Else exits before here, so
            ' it is never read unassigned.
            arrTypA = arrTyp


            ' Both counters start at -1, so the first ReDim Preserve in each loop produces bound
            ' 0. After a loop the counter equals the last filled index, or stays -1 when nothing
            ' was added.
            Dim arrEnumIndex As Integer = -1
            Dim arrEnumWertIndex As Integer = -1
            ' These start as Nothing rather than as empty arrays. ReDim Preserve on a Nothing
            ' array simply creates it, so no separate first-time branch is needed.
            Dim arrEnumNeu() As String = Nothing
            Dim arrEnumWertNeu() As String = Nothing

            ' Builds arrEnumA in the same order as arrEnumWert. The position in the result is the
            ' index that arrEnum entries and intEnum refer to.
            For i As Integer = 0 To arrEnumWert.GetUpperBound(0)
                ' For the "Anpassung A0" entry the split gives "Anpassung A0", "5" and " %", and
                ' the next lines join them again in the same order.
                strTr = Split(arrEnumWert(i), "÷")
                arrEnumIndex = arrEnumIndex + 1
                ' The array grows one element per pass, so its upper bound always equals
                ' arrEnumIndex.
                ReDim Preserve arrEnumNeu(arrEnumIndex)
                ' An entry with fewer than three fields throws here and goes to the Catch. That
                ' leaves arrEnumA unassigned while arrTypA has already been set.
                arrEnumNeu(arrEnumIndex) = strTr(0) & "÷" & strTr(1) & "÷" & strTr(2)
            Next
            ' arrEnumA is assigned only after the whole parameter list is built. A failure partway
            ' through leaves the caller's earlier array in place rather than a partial one.
            arrEnumA = arrEnumNeu
            ' Keeps only the choices whose first field equals intEnum. For example, in "Bemaßung
            ' Toleranz" with intEnum = 8 the result is "Ansicht÷ aktive Ansicht", "Blatt÷ aktives
            ' Blatt" and "Dokument÷ aktives Dokument".
            For i As Integer = 0 To arrEnum.GetUpperBound(0)
                ' In "Dokument ausblenden einblenden" with intEnum = 2, only the generated slots
                ' 6, 7 and 8 pass the test. They give "0~0÷ nicht aktualisieren", "True÷
                ' einblenden" and "False÷ ausblenden".
                strTr = Split(arrEnum(i), "÷")
                ' Every entry is converted with CDbl before the comparison, not only the matching
                ' ones. One non-numeric first field anywhere in the table throws. The comparison
                ' is numeric, so "10" matches intEnum = 10 and not 1.
                If intEnum = CDbl(strTr(0)) Then
                    ' The counter advances only on a match, so arrEnumWertNeu holds the matches
                    ' packed from index 0 in table order, wherever they sit in arrEnum.
                    arrEnumWertIndex = arrEnumWertIndex + 1
                    ReDim Preserve arrEnumWertNeu(arrEnumWertIndex)
                    ' Only fields 1 and 2 are joined. A fourth field is dropped, and spaces inside
                    ' the fields are kept.
                    arrEnumWertNeu(arrEnumWertIndex) = strTr(1) & "÷" & strTr(2)
                End If
            Next
            ' If no entry matches intEnum, arrEnumWertNeu is still Nothing, and arrEnumWertA is
            ' set to Nothing rather than to an empty array.
            arrEnumWertA = arrEnumWertNeu
        Catch ex As Exception
            ' The message names this method. The output arrays assigned before the failure keep
            ' their new contents.
            MessageBox.Show("ArrEnumWertDefault:  " & ex.Message)
            Exit Sub
        End Try
    End Sub

End Class
End Namespace
