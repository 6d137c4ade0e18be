' Builds, for one command chosen by its display name, the rows of a settings table and the list of
' choices for one setting in that table, all as strings split by "÷". One Select Case holds every
' command's data. Each branch fills a label table (label, default value, option), a choice table
' whose rows start with the zero-based index of the label row they belong to, and a three-entry
' Yes/No array. After the branch, label rows are cut to three fields, and choice rows are filtered
' by the requested index and cut to value and text. All three results go back through ByRef
' parameters, and no state is kept between calls.
Imports System.Data.SQLite
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ComName selects the branch, and intEnum picks which label row's choices come back. Example:
    ''' "Bemaßung Text zentrieren" with intEnum 1 gives arrEnumA {"Zentriert÷True÷ .",
    ''' "Bereich÷Blatt÷ ."}. It gives arrEnumWertA {"Bemassung÷ active Bemaßung", "Ansicht÷ aktive
    ''' Ansicht", "Blatt÷ aktives Blatt", "Dokument÷ aktives Dokument"}. It gives arrTypA {"No",
    ''' "No", "Yes"}. On an early exit (cutoff date or unknown name), none of the three ByRef
    ''' arguments is assigned.
    ''' </summary>
    Private Sub ArrEnumWertDefault(ComName As String, intEnum As Integer, ByRef arrEnumA As Array, ByRef arrEnumWertA As Array,
                               ByRef arrTypA As Array)
        ' Each local starts with one element so every branch can grow it with ReDim Preserve.
        ' Being local, nothing from an earlier call survives. Preserve keeps only the unset first
        ' slot, which each branch then overwrites.
        Dim arr01(0) As String
        ' Choice rows have the form "labelIndex÷value÷text". The first field must read as a
        ' number, because the filter at the end compares it numerically with intEnum. Some rows
        ' carry a fourth field, which the filter drops.
        Dim arr02(0) As String
        ' Every branch replaces arr03 with a three-element literal, so arrTypA always has exactly
        ' three entries when it is assigned.
        Dim arr03(0) As String


        ' This check runs before any table is built. After the cutoff, every call shows the
        ' message and returns with all ByRef arguments left exactly as the caller passed them.
        ' Date.Now is local time, so the switch happens at local midnight.
        If Date.Now >= New Date(2024, 8, 1) Then
            MessageBox.Show("Expiry date: 01.08.2024. 'kontakt@mail.example'")
            Exit Sub
        End If


        ' The Try covers the table building and both split loops. Examples of exceptions: a label
        ' row with fewer than three fields, a choice row whose first field is not numeric, or a
        ' ReDim bound smaller than an index assigned. Any such exception reaches the handler at
        ' the end, which shows a message and returns normally.
        Try
            ' The name is matched against the literal names below, including umlauts and ß. Any
            ' name not listed falls to Case Else.
            Select Case ComName
                ' There are three labels. Indices 0 and 1 offer False, True and Ungebundene. Index
                ' 2 offers the scope Ansicht, Blatt or Dokument. Each default in arr01
                ' (Ungebundene, Ungebundene, Blatt) is one of the values offered for that index.
                Case "Ansicht bereinigen"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ' ReDim Preserve on the one-element local grows it to three slots; the single
                    ' preserved slot is overwritten immediately.
                    ReDim Preserve arr01(2) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Mittelkreuze÷Ungebundene÷ ." 'Label, Wert, Option
                    arr01(1) = "Mittellinie÷Ungebundene÷ ."
                    arr01(2) = "Bereich÷Blatt÷ ."

                    ReDim Preserve arr02(8) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷False÷ nicht löschen"
                    arr02(1) = "0÷True÷ alle löschen"
                    arr02(2) = "0÷Ungebundene÷ Nur ungebundene" 'Spalte+Zeile= Labeltext, Spalte+Zeile+Text= Ohne Wert
                    arr02(3) = "1÷False÷ nicht löschen"
                    arr02(4) = "1÷True÷ alle löschen"
                    arr02(5) = "1÷Ungebundene÷ Nur ungebundene"
                    arr02(6) = "2÷Ansicht÷ active Ansicht"
                    arr02(7) = "2÷Blatt÷ actives Blatt"
                    arr02(8) = "2÷Dokument÷ actives Dokument"

                ' Label 0 (default 1) takes its value from group 0, which offers values 0 to 2.
                ' Label 1 (default 0) takes its value from group 1, which offers values 0 to 7.
                ' Group 2 is the usual Ansicht, Blatt, Dokument scope. 3 + 8 + 3 rows give the
                ' bound 13.
                Case "Ansicht Tangentiale Kante"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(2) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "KantenTyp÷1÷ ."
                    arr01(1) = "LinieTyp÷0÷ ."
                    arr01(2) = "Bereich÷Ansicht÷ ."

                    ' Each ReDim bound in this method must equal the last index the branch
                    ' assigns. A lower bound throws on the first assignment past it. A higher one
                    ' leaves slots holding Nothing, which the split loops at the end cannot break
                    ' into fields.
                    ReDim Preserve arr02(13) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷0÷swTangentEdgesHidden"
                    arr02(1) = "0÷1÷swTangentEdgesVisibleAndFonted"
                    arr02(2) = "0÷2÷swTangentEdgesVisible"
                    arr02(3) = "1÷0÷swLineCONTINUOUS"
                    arr02(4) = "1÷1÷swLineHIDDEN"
                    arr02(5) = "1÷2÷swLinePHANTOM"
                    arr02(6) = "1÷3÷swLineCHAIN"
                    arr02(7) = "1÷4÷swLineCENTER"
                    arr02(8) = "1÷5÷swLineSTITCH"
                    arr02(9) = "1÷6÷swLineCHAINTHICK"
                    arr02(10) = "1÷7÷swLineDEFAULT"
                    arr02(11) = "2÷Ansicht÷ aktive Ansicht"
                    arr02(12) = "2÷Blatt÷ aktives Blatt"
                    arr02(13) = "2÷Dokument÷ aktives Dokument"

                ' There are nine labels. Group 0 offers tolerance types 0 to 11. Groups 1 and 2
                ' offer fit classes (upper case for 1, lower case for 2), each ending with a "0~0"
                ' row. Groups 3 and 4 offer the same 18 values from 0.1 to 10. Groups 5 and 6 are
                ' numbered choices, group 7 is True/False, and group 8 is the scope. The row count
                ' is 12+10+10+18+18+4+3+2+3 = 80, hence the bound 79.
                Case "Bemaßung Toleranz"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(8) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Toleranz Typ÷0÷ ."
                    arr01(1) = "Bohrung÷0~0÷ ."
                    arr01(2) = "Welle÷0~0÷ ."
                    arr01(3) = "Min Wert÷1÷ ."
                    arr01(4) = "Max Wert÷1÷ ."
                    arr01(5) = "Klassifizierung÷0÷ ."
                    arr01(6) = "Anpassen der Anzeigeart÷3÷ ."
                    arr01(7) = "Klammern anzeigen÷False÷ ."
                    arr01(8) = "Bereich÷Ansicht÷ ."

                    ' The bound 79 matches the 80 rows counted above. Adding a choice to any group
                    ' means renumbering every later row and raising this bound by one.
                    ReDim Preserve arr02(79) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷0÷ Keine"
                    arr02(1) = "0÷1÷ Grundlegend"
                    arr02(2) = "0÷2÷ Zweiseitig"
                    arr02(3) = "0÷3÷ Limit"
                    arr02(4) = "0÷4÷ Symmetrisch +- MaxValue"
                    arr02(5) = "0÷5÷ Min"
                    arr02(6) = "0÷6÷ Max"
                    arr02(7) = "0÷7÷ Passung"
                    arr02(8) = "0÷8÷ Passung mit Toleranz"
                    arr02(9) = "0÷9÷ Passung nur Toleranz"
                    arr02(10) = "0÷10÷ swTolBLOCK"
                    arr02(11) = "0÷11÷ swTolGeneral"
                    arr02(12) = "1÷F6÷ ."
                    arr02(13) = "1÷G6÷ ."
                    arr02(14) = "1÷H6÷ ."
                    arr02(15) = "1÷F7÷ ."
                    arr02(16) = "1÷G7÷ ."
                    arr02(17) = "1÷H7÷ ."
                    arr02(18) = "1÷F8÷ ."
                    arr02(19) = "1÷G8÷ ."
                    arr02(20) = "1÷H8÷ ."
                    ' This row has four fields. For intEnum 1 the filter returns "0~0÷ nicht
                    ' aktualisieren" and drops the trailing " .".
                    arr02(21) = "1÷0~0÷ nicht aktualisieren÷ ."
                    arr02(22) = "2÷f6÷ ."
                    arr02(23) = "2÷g6÷ ."
                    arr02(24) = "2÷h6÷ ."
                    arr02(25) = "2÷f7÷ ."
                    arr02(26) = "2÷g7÷ ."
                    arr02(27) = "2÷h7÷ ."
                    arr02(28) = "2÷f8÷ ."
                    arr02(29) = "2÷g8÷ ."
                    arr02(30) = "2÷h8÷ ."
                    arr02(31) = "2÷0~0÷ nicht aktualisieren÷ ."
                    arr02(32) = "3÷0.1÷ ."
                    arr02(33) = "3÷0.2÷ ."
                    arr02(34) = "3÷0.3÷ ."
                    arr02(35) = "3÷0.4÷ ."
                    arr02(36) = "3÷0.5÷ ."
                    arr02(37) = "3÷0.6÷ ."
                    arr02(38) = "3÷0.7÷ ."
                    arr02(39) = "3÷0.8÷ ."
                    arr02(40) = "3÷1÷ ."
                    arr02(41) = "3÷2÷ ."
                    arr02(42) = "3÷3÷ ."
                    arr02(43) = "3÷4÷ ."
                    arr02(44) = "3÷5÷ ."
                    arr02(45) = "3÷6÷ ."
                    arr02(46) = "3÷7÷ ."
                    arr02(47) = "3÷8÷ ."
                    arr02(48) = "3÷9÷ ."
                    arr02(49) = "3÷10÷ ."
                    arr02(50) = "4÷0.1÷ ."
                    arr02(51) = "4÷0.2÷ ."
                    arr02(52) = "4÷0.3÷ ."
                    arr02(53) = "4÷0.4÷ ."
                    arr02(54) = "4÷0.5÷ ."
                    arr02(55) = "4÷0.6÷ ."
                    arr02(56) = "4÷0.7÷ ."
                    arr02(57) = "4÷0.8÷ ."
                    arr02(58) = "4÷1÷ ."
                    arr02(59) = "4÷2÷ ."
                    arr02(60) = "4÷3÷ ."
                    arr02(61) = "4÷4÷ ."
                    arr02(62) = "4÷5÷ ."
                    arr02(63) = "4÷6÷ ."
                    arr02(64) = "4÷7÷ ."
                    arr02(65) = "4÷8÷ ."
                    arr02(66) = "4÷9÷ ."
                    arr02(67) = "4÷10÷ ."
                    arr02(68) = "5÷0÷ Benutzerdefiniert"
                    arr02(69) = "5÷1÷ Spielpassung"
                    arr02(70) = "5÷2÷ Übergangspassung"
                    arr02(71) = "5÷3÷ Übermaßpassung"
                    arr02(72) = "6÷1÷ Geschichtet mit Linienanzeige"
                    arr02(73) = "6÷2÷ Geschichtet ohne Linienanzeige"
                    arr02(74) = "6÷3÷ Linear"
                    arr02(75) = "7÷True÷ ."
                    arr02(76) = "7÷False÷ ."
                    arr02(77) = "8÷Ansicht÷ aktive Ansicht"
                    arr02(78) = "8÷Blatt÷ aktives Blatt"
                    arr02(79) = "8÷Dokument÷ aktives Dokument"

                ' All five labels default to "0~0". Groups 1 and 2 each have 13 rows. Groups 0, 3
                ' and 4 have only the "0~0" row, so intEnum 3 yields the one-element array {"0~0÷
                ' nicht aktualisieren"}. Repeated tokens within a group come back as separate
                ' entries; the filter does not remove duplicates.
                Case "Bemaßung Text"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(4) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Nur Text÷0~0÷ ."
                    arr01(1) = "Prefix÷0~0÷ ."
                    arr01(2) = "Suffix÷0~0÷ ."
                    arr01(3) = "Text oben÷0~0÷ ."
                    arr01(4) = "Text unten÷0~0÷ ."

                    ReDim Preserve arr02(28) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷0~0÷ nicht aktualisieren÷ ."
                    arr02(1) = "1÷<MOD-BOX>÷ ."
                    arr02(2) = "1÷<HOLE-SINK>÷ ."
                    arr02(3) = "1÷<HOLE-SPOT>÷ ."
                    arr02(4) = "1÷<MOD-DIAM>÷ ."
                    arr02(5) = "1÷<MOD-DEG>÷ ."
                    arr02(6) = "1÷<MOD-PM>÷ ."
                    arr02(7) = "1÷<MOD-CL>÷ ."
                    arr02(8) = "1÷<MOD-BOX>÷ ."
                    arr02(9) = "1÷<HOLE-SINK>÷ ."
                    arr02(10) = "1÷<HOLE-SPOT>÷ ."
                    arr02(11) = "1÷<HOLE-DEPTH>÷ ."
                    arr02(12) = "1÷x45<MOD-DEG>÷ ."
                    arr02(13) = "1÷0~0÷ nicht aktualisieren÷ ."
                    arr02(14) = "2÷<MOD-BOX>÷ ."
                    arr02(15) = "2÷<HOLE-SINK>÷ ."
                    arr02(16) = "2÷<HOLE-SPOT>÷ ."
                    arr02(17) = "2÷<MOD-DIAM>÷ ."
                    arr02(18) = "2÷<MOD-DEG>÷ ."
                    arr02(19) = "2÷<MOD-PM>÷ ."
                    arr02(20) = "2÷<MOD-CL>÷ ."
                    arr02(21) = "2÷<MOD-BOX>÷ ."
                    arr02(22) = "2÷<HOLE-SINK>÷ ."
                    arr02(23) = "2÷<HOLE-SPOT>÷ ."
                    arr02(24) = "2÷<HOLE-DEPTH>÷ ."
                    arr02(25) = "2÷x45<MOD-DEG>÷ ."
                    arr02(26) = "2÷0~0÷ nicht aktualisieren÷ ."
                    arr02(27) = "3÷0~0÷ nicht aktualisieren÷ ."
                    arr02(28) = "4÷0~0÷ nicht aktualisieren÷ ."

                ' Group 0 offers six numbered modes, 0 to 5, and the default 5 is the last of
                ' them. Labels 1 to 5 each pick 5, 10 or 15, and their option field is "%". Label
                ' 6 is the scope, which here also offers Bemassung. That gives 6 + 15 + 4 = 25
                ' rows, hence the bound 24.
                Case "Bemaßung Pfeilseite"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(6) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Pfeilseite÷5÷ ."
                    arr01(1) = "Anpassung A0÷5÷ %"
                    arr01(2) = "Anpassung A1÷5÷ %"
                    arr01(3) = "Anpassung A2÷5÷ %"
                    arr01(4) = "Anpassung A3÷5÷ %"
                    arr01(5) = "Anpassung A4÷5÷ %"
                    arr01(6) = "Bereich÷Blatt÷ ."

                    ReDim Preserve arr02(24) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷0÷ Innen - Always inside"
                    arr02(1) = "0÷1÷ Außen - Always outside"
                    arr02(2) = "0÷2÷ Innen oder Außen (Auto)"
                    arr02(3) = "0÷3÷ Nach Dokument"
                    arr02(4) = "0÷4÷ Wie es ist"
                    arr02(5) = "0÷5÷ An Bemaßungswert und Ansichtmaßstab anpassen"
                    arr02(6) = "1÷5÷ %"
                    arr02(7) = "1÷10÷ %"
                    arr02(8) = "1÷15÷ %"
                    arr02(9) = "2÷5÷ %"
                    arr02(10) = "2÷10÷ %"
                    arr02(11) = "2÷15÷ %"
                    arr02(12) = "3÷5÷ %"
                    arr02(13) = "3÷10÷ %"
                    arr02(14) = "3÷15÷ %"
                    arr02(15) = "4÷5÷ %"
                    arr02(16) = "4÷10÷ %"
                    arr02(17) = "4÷15÷ %"
                    arr02(18) = "5÷5÷ %"
                    arr02(19) = "5÷10÷ %"
                    arr02(20) = "5÷15÷ %"
                    arr02(21) = "6÷Bemassung÷ active Bemaßung"
                    arr02(22) = "6÷Ansicht÷ active Ansicht"
                    arr02(23) = "6÷Blatt÷ actives Blatt"
                    arr02(24) = "6÷Dokument÷ actives Dokument"

                ' There is one True/False label and one scope label. The scope group offers
                ' Bemassung in addition to Ansicht, Blatt and Dokument.
                Case "Bemaßung Text zentrieren"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(1) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Zentriert÷True÷ ."
                    arr01(1) = "Bereich÷Blatt÷ ."

                    ReDim Preserve arr02(5) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True÷ Zentriert"
                    arr02(1) = "0÷False÷ nicht Zentriert"
                    arr02(2) = "1÷Bemassung÷ active Bemaßung"
                    arr02(3) = "1÷Ansicht÷ aktive Ansicht"
                    arr02(4) = "1÷Blatt÷ aktives Blatt"
                    arr02(5) = "1÷Dokument÷ aktives Dokument"

                ' Group 0 chooses whether the document setting is used. Groups 1 and 2 offer the
                ' same eleven arrow styles, numbered 0 to 10, and both defaults are 1 (Filled).
                ' Group 3 is the scope. That gives 2 + 11 + 11 + 4 = 28 rows, hence the bound 27.
                Case "Bemaßung Pfeile Typ"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(3) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "UseDoc÷True÷ ."
                    arr01(1) = "Arrow1÷1÷ ."
                    arr01(2) = "Arrow2÷1÷ ."
                    arr01(3) = "Bereich÷Ansicht÷ ."

                    ReDim Preserve arr02(27) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True÷ Dokumenteinstelung"
                    arr02(1) = "0÷False÷ nicht Dokumenteinstelung"
                    arr02(2) = "1÷0÷ No fill"     'Spalte+Zeile= Labeltext, Spalte+Zeile+Text= Ohne Wert
                    arr02(3) = "1÷1÷ Filled"
                    arr02(4) = "1÷2÷ Slash"
                    arr02(5) = "1÷3÷ Filled circle"
                    arr02(6) = "1÷4÷ No fill circle"
                    arr02(7) = "1÷5÷ Wide"
                    arr02(8) = "1÷6÷ ISO wide"
                    arr02(9) = "1÷7÷ GOST standard"
                    arr02(10) = "1÷8÷ Filled top only"
                    arr02(11) = "1÷9÷ Filled bottom only"
                    arr02(12) = "1÷10÷ None"
                    arr02(13) = "2÷0÷ No fill"     'Spalte+Zeile= Labeltext, Spalte+Zeile+Text= Ohne Wert
                    arr02(14) = "2÷1÷ Filled"
                    arr02(15) = "2÷2÷ Slash"
                    arr02(16) = "2÷3÷ Filled circle"
                    arr02(17) = "2÷4÷ No fill circle"
                    arr02(18) = "2÷5÷ Wide"
                    arr02(19) = "2÷6÷ ISO wide"
                    arr02(20) = "2÷7÷ GOST standard"
                    arr02(21) = "2÷8÷ Filled top only"
                    arr02(22) = "2÷9÷ Filled bottom only"
                    arr02(23) = "2÷10÷ None"
                    arr02(24) = "3÷Bemassung÷ active Bemaßung"
                    arr02(25) = "3÷Ansicht÷ active Ansicht"
                    arr02(26) = "3÷Blatt÷ actives Blatt"
                    arr02(27) = "3÷Dokument÷ actives Dokument"

                ' Groups 1 to 4 each list values 0 to 7 with text showing the step for that count,
                ' for example value 2 with text 0.01. Each group ends with a "0~0" row. The
                ' defaults Primary 2, Dual 4, PrimaryTol 3 and DualTol 6 are all among those
                ' values. That gives 2 + 4*9 + 4 = 42 rows, hence the bound 41.
                Case "Bemaßung Genauigkeit"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(5) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "UseDoc÷False÷ ."
                    arr01(1) = "Primary÷2÷ ."
                    arr01(2) = "Dual÷4÷ ."
                    arr01(3) = "PrimaryTol÷3÷ ."
                    arr01(4) = "DualTol÷6÷ ."
                    arr01(5) = "Bereich÷Bemassung÷ ."

                    ReDim Preserve arr02(41) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True÷ Dokumenteinstelung"
                    arr02(1) = "0÷False÷ nicht Dokumenteinstelung"
                    arr02(2) = "1÷0÷0"     'Spalte+Zeile= Labeltext, Spalte+Zeile+Text= Ohne Wert
                    arr02(3) = "1÷1÷0.1"
                    arr02(4) = "1÷2÷0.01"
                    arr02(5) = "1÷3÷0.001"
                    arr02(6) = "1÷4÷0.0001"
                    arr02(7) = "1÷5÷0.00001"
                    arr02(8) = "1÷6÷0.000001"
                    arr02(9) = "1÷7÷0.0000001"
                    arr02(10) = "1÷0~0÷ nicht aktualisieren"
                    arr02(11) = "2÷0÷0"     'Spalte+Zeile= Labeltext, Spalte+Zeile+Text= Ohne Wert
                    arr02(12) = "2÷1÷0.1"
                    arr02(13) = "2÷2÷0.01"
                    arr02(14) = "2÷3÷0.001"
                    arr02(15) = "2÷4÷0.0001"
                    arr02(16) = "2÷5÷0.00001"
                    arr02(17) = "2÷6÷0.000001"
                    arr02(18) = "2÷7÷0.0000001"
                    arr02(19) = "2÷0~0÷ nicht aktualisieren"
                    arr02(20) = "3÷0÷0"     'Spalte+Zeile= Labeltext, Spalte+Zeile+Text= Ohne Wert
                    arr02(21) = "3÷1÷0.1"
                    arr02(22) = "3÷2÷0.01"
                    arr02(23) = "3÷3÷0.001"
                    arr02(24) = "3÷4÷0.0001"
                    arr02(25) = "3÷5÷0.00001"
                    arr02(26) = "3÷6÷0.000001"
                    arr02(27) = "3÷7÷0.0000001"
                    arr02(28) = "3÷0~0÷ nicht aktualisieren"
                    arr02(29) = "4÷0÷0"     'Spalte+Zeile= Labeltext, Spalte+Zeile+Text= Ohne Wert
                    arr02(30) = "4÷1÷0.1"
                    arr02(31) = "4÷2÷0.01"
                    arr02(32) = "4÷3÷0.001"
                    arr02(33) = "4÷4÷0.0001"
                    arr02(34) = "4÷5÷0.00001"
                    arr02(35) = "4÷6÷0.000001"
                    arr02(36) = "4÷7÷0.0000001"
                    arr02(37) = "4÷0~0÷ nicht aktualisieren"
                    arr02(38) = "5÷Bemassung÷ aktive Bemassung"
                    arr02(39) = "5÷Ansicht÷ aktive Ansicht"
                    arr02(40) = "5÷Blatt÷ aktives Blatt"
                    arr02(41) = "5÷Dokument÷ aktives Dokument"

                ' Here the flags are Yes, Yes, No, and the labels have no scope row. The defaults
                ' True, "Im zuletzt verwendeten Ordner" and True each equal one value in their own
                ' group.
                Case "Dokument speichern unter"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"Yes", "Yes", "No"} 'Spalte3 Arrary mit Datentype mit
                    ReDim Preserve arr01(2) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Zeichnung speichern÷True÷ ."
                    arr01(1) = "Speichern in÷Im zuletzt verwendeten Ordner÷ ."
                    arr01(2) = "Nur schreibgeschutzte Dokumente÷True÷ ."

                    ReDim Preserve arr02(5) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True÷ Zeichnung speichern"
                    arr02(1) = "0÷False÷ Zeichnung nicht speichern"
                    arr02(2) = "1÷In demselben Ordner÷ ."
                    arr02(3) = "1÷Im zuletzt verwendeten Ordner÷ ."
                    arr02(4) = "2÷True÷ schreibgeschutzte Dokumente speichern"
                    arr02(5) = "2÷False÷ schreibgeschutzte Dokumente nicht speichern"

                ' Labels 3 to 5 default to display-state names. Each of their groups offers that
                ' same name or "0~0". Label 6 (default 1) picks which of the three states is
                ' active, from values 1 to 3.
                Case "Dokument Anzeigestatus Normteile"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "Yes", "No"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(6) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Andere Anzeigestatus löschen÷True÷ ."
                    arr01(1) = "Unterbaugruppe bearbeiten÷False÷ ."
                    arr01(2) = "IsFastener÷True÷ ."
                    arr01(3) = "Anzeigestatus 1÷normal÷ ."
                    arr01(4) = "Anzeigestatus 2÷ohne normteile muster÷ ."
                    arr01(5) = "Anzeigestatus 3÷ohne normteile÷ ."
                    arr01(6) = "Anzeigestatus Aktiv÷1÷ ."

                    ReDim Preserve arr02(14) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True÷Andere Anzeigestatus löschen"
                    arr02(1) = "0÷False÷Andere Anzeigestatus nicht  löschen"
                    arr02(2) = "1÷True÷Unterbaugruppe bearbeiten"
                    arr02(3) = "1÷False÷Unterbaugruppe nicht bearbeiten"
                    arr02(4) = "2÷True÷IsFastener Teile einbeziehen"
                    arr02(5) = "2÷False÷IsFastener Teile nicht einbeziehen"
                    arr02(6) = "3÷normal÷ Text unten schreiben um zu ändern"
                    arr02(7) = "3÷0~0÷ nicht aktualisieren"
                    arr02(8) = "4÷ohne normteile muster÷ Text unten schreiben um zu ändern"
                    arr02(9) = "4÷0~0÷ nicht aktualisieren"
                    arr02(10) = "5÷ohne normteile÷ Text unten schreiben um zu ändern"
                    arr02(11) = "5÷0~0÷ nicht aktualisieren"
                    arr02(12) = "6÷1÷ Anzeigestatus 1 Aktiv"
                    arr02(13) = "6÷2÷ Anzeigestatus 2 Aktiv"
                    arr02(14) = "6÷3÷ Anzeigestatus 3 Aktiv"

                ' There is a single label row, so only intEnum 0 finds choices. Any other index
                ' leaves arrEnumWertA as Nothing.
                Case "Dokument Zeichnung Struktur"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(0) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Bereich÷Blatt÷ ."

                    ReDim Preserve arr02(1) 'Spalte2 Arrary mit Enum 
                    arr02(0) = "0÷Blatt÷ aktives Blatt"
                    arr02(1) = "0÷Dokument÷ aktives Dokument"

                Case "Dokument ExcludeFromCutList"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"Yes", "No", "No"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(0) 'Spalte1 Arrary mit Labels Bereich
                    ' This label row has four fields. The label loop keeps
                    ' "ExcludeFromCutList÷Nicht zu konfigurieren÷True" and drops " .".
                    arr01(0) = "ExcludeFromCutList÷Nicht zu konfigurieren÷True÷ ."

                    ReDim Preserve arr02(0) 'Spalte2 Arrary mit Enum 
                    arr02(0) = "0÷Nicht zu konfigurieren÷ ."

                ' Groups 1 and 2 offer sizes 0 to 5 plus the value 100. Group 3 lists six template
                ' names read from Settings, plus "0~0". Groups 4 and 5 offer True, a false value,
                ' Vergr and Verkl. Group 6 is the scope, which here offers only Ansicht and Blatt.
                ' That gives 1 + 7 + 7 + 7 + 4 + 4 + 2 = 32 rows, hence the bound 31.
                Case "Dokument Blatt einstellen"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu 
                    ReDim Preserve arr01(6) 'Spalte1 Arrary mit Labels Bereich
                    ' Unlike most labels here, this one's third field is text rather than " .". It
                    ' is returned unchanged in arrEnumA.
                    arr01(0) = "Blattname÷0~0÷ nicht aktualisieren"
                    arr01(1) = "Blatt Grosse÷3÷ ."
                    arr01(2) = "Vorlage Grosse÷3÷ ."
                    ' Settings.VorlageA3 is read on every call, so the default follows the current
                    ' setting. It is the same text as choice arr02(18). A template name containing
                    ' "÷" would shift the fields after Split.
                    arr01(3) = "Blatt Vorlage÷" & Settings.VorlageA3 & "÷ ."
                    arr01(4) = "Blattmaßstab anpassen÷True÷ ."
                    arr01(5) = "Ansichtmaßstab anpassen÷True÷ ."
                    arr01(6) = "Bereich÷Blatt÷ ."

                    ReDim Preserve arr02(31) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷0~0÷ nicht aktualisieren"
                    arr02(1) = "1÷0÷ Blatt A0"
                    arr02(2) = "1÷1÷ Blatt A1"
                    arr02(3) = "1÷2÷ Blatt A2"
                    arr02(4) = "1÷3÷ Blatt A3"
                    arr02(5) = "1÷4÷ Blatt A4"
                    arr02(6) = "1÷5÷ Blatt A4 Vertikal"
                    arr02(7) = "1÷100÷ nicht aktualisieren"
                    arr02(8) = "2÷0÷ Vorlage A0"
                    arr02(9) = "2÷1÷ Vorlage A1"
                    arr02(10) = "2÷2÷ Vorlage A2"
                    arr02(11) = "2÷3÷ Vorlage A3"
                    arr02(12) = "2÷4÷ Vorlage A4"
                    arr02(13) = "2÷5÷ Vorlage A4 Vertikal"
                    arr02(14) = "2÷100÷ nicht aktualisieren"
                    arr02(15) = "3÷" & Settings.VorlageA0 & "÷ ."
                    arr02(16) = "3÷" & Settings.VorlageA1 & "÷ ."
                    arr02(17) = "3÷" & Settings.VorlageA2 & "÷ ."
                    arr02(18) = "3÷" & Settings.VorlageA3 & "÷ ."
                    arr02(19) = "3÷" & Settings.VorlageA4_H & "÷ ."
                    arr02(20) = "3÷" & Settings.VorlageA4_V & "÷ ."
                    arr02(21) = "3÷0~0÷ nicht aktualisieren"
                    arr02(22) = "4÷True÷ Automatisch vergrößern oder verkleinern"
                    arr02(23) = "4÷False÷ Blattmaßstab nicht anpassen"
                    arr02(24) = "4÷Vergr÷ Blattmaßstab  vergrößern"
                    arr02(25) = "4÷Verkl÷ Blattmaßstab verkleinern"
                    arr02(26) = "5÷True÷ Automatisch vergrößern oder verkleinern (Benutzerdefinierter Maßstab)"
                    ' Values are not trimmed anywhere, so this row's value comes back exactly as
                    ' written, including its trailing space.
                    arr02(27) = "5÷Fals ÷ Ansichtmaßstab nicht anpassen (Benutzerdefinierter Maßstab)"
                    arr02(28) = "5÷Vergr÷ Ansichtmaßstab  vergrößern (Benutzerdefinierter Maßstab)"
                    arr02(29) = "5÷Verkl÷ Ansichtmaßstab verkleinern (Benutzerdefinierter Maßstab)"
                    arr02(30) = "6÷Ansicht÷ aktive Ansicht"
                    arr02(31) = "6÷Blatt÷ aktives Blatt"

                ' There are 27 labels, indices 0 to 26. Each third field holds a number instead of
                ' " ."; it passes through unchanged. All flags are Yes, and all choices are
                ' generated by the loop below.
                Case "Dokument ausblenden einblenden"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"Yes", "Yes", "Yes"} 'Spalte3 Arrary mit Datentype  und bNew_fügt Elemente hinzu
                    ReDim Preserve arr01(26) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Komponentenbeschriftungen÷False÷575"
                    arr01(1) = "Beschriftungen oberster Ebene÷False÷197"
                    arr01(2) = "Achsen÷False÷4"
                    arr01(3) = "Temporäre Achsen÷False÷7"
                    arr01(4) = "Kameras÷False÷314"
                    arr01(5) = "Massenmittelpunkt÷False÷529"
                    arr01(6) = "Begranzungsrahmen÷False÷684"
                    arr01(7) = "Koordinatensysteme÷False÷13"
                    arr01(8) = "Bezugselemente-Referenzrahmen÷False÷618"
                    arr01(9) = "Kurven÷False÷195"
                    arr01(10) = "Bemaßungsnamen÷False÷76"
                    arr01(11) = "Beleuchtung÷False÷313"
                    arr01(12) = "Ursprünge÷False÷6"
                    arr01(13) = "Ebene÷False÷5"
                    arr01(14) = "Aktivierte Schnittebenen÷False÷374"
                    arr01(15) = "Punkte÷False÷219"
                    arr01(16) = "Leitungsführungspunkte÷False÷19"
                    arr01(17) = "Skizzen÷True÷196"
                    arr01(18) = "Skizzenbemaßungen÷True÷616"
                    arr01(19) = "Sketch Planes÷False÷664"
                    arr01(20) = "Skizzenbeziehungen÷True÷229"
                    arr01(21) = "Schweißnaht÷False÷665"
                    arr01(22) = "Schweißnaht÷False÷665"
                    arr01(23) = "Fehler bei Beschriftungsverknüpfung÷False÷347"
                    arr01(24) = "Verknüpfungsvariablen Beschriftung÷False÷348"
                    arr01(25) = "Markierungen÷False÷662"
                    arr01(26) = "Grid÷False÷57"

                    ' The bound 80 is 27 labels times 3 rows each, minus one.
                    ReDim Preserve arr02(80) 'Spalte2 Arrary mit Enum
                    Dim p_a As Integer
                    ' Example: p_a 5 fills slots 15, 16 and 17 with "5÷0~0÷ nicht aktualisieren",
                    ' "5÷True÷ einblenden" and "5÷False÷ ausblenden". So intEnum 5 returns exactly
                    ' those three choices, with the index removed.
                    For p_a = 0 To 26
                        ' pp_a starts at 3*p_a and is advanced twice, so each label takes three
                        ' consecutive slots with no overlap. For p_a 26 the last slot is 80, which
                        ' is the ReDim bound.
                        Dim pp_a As Integer = 3 * p_a
                        arr02(pp_a) = p_a & "÷0~0÷ nicht aktualisieren"
                        pp_a = pp_a + 1
                        arr02(pp_a) = p_a & "÷True÷ einblenden"
                        pp_a = pp_a + 1
                        arr02(pp_a) = p_a & "÷False÷ ausblenden"
                    Next

                ' There is one label and a single True/False group. The default True equals the
                ' first choice.
                Case "Dokument Einblenden Alles"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"Yes", "Yes", "Yes"} 'Spalte3 Arrary mit Datentype mit
                    ReDim Preserve arr01(0) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Einblenden Alles÷True÷ ."

                    ReDim Preserve arr02(1) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True÷ Einblenden Alles"
                    arr02(1) = "0÷False÷ Ausblenden Alles"

                ' There are 16 labels. Groups 0 to 4 are True/False switches for configuration
                ' scopes. Group 5 offers "0~0" or AktKonf, group 7 offers data-type numbers, and
                ' groups 9, 11, 13 and 15 offer property tokens. Groups 6, 8, 10, 12 and 14 offer
                ' only "0~0". The defaults Wert1 "SW-Material@", Wert3 "SW-Mass@" and DataTyp 30
                ' each appear in their own group. In total there are 49 rows, hence the bound 48.
                Case "Dokument Eigenschaften"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"Yes", "Yes", "Yes"} 'Spalte3 Arrary mit Datentype mit
                    ReDim Preserve arr01(15) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Konfiguration-Alle÷True÷ ."
                    arr01(1) = "Konfiguration-abgeleitete÷False÷ ."
                    arr01(2) = "Konfiguration-Benutzerdefiniert÷False÷ ."
                    arr01(3) = "Konfiguration-Standard÷False÷ ."
                    arr01(4) = "Abgeleitete-StandardSM-FLAT-PATTERN÷False÷ ."
                    arr01(5) = "Konfigurationen÷0~0÷ ."
                    arr01(6) = "Eigenschaften Name÷GrundMakro÷ ."
                    arr01(7) = "DataTyp÷30÷ ."
                    ' Fields are not trimmed, so the default "   Material: " keeps its leading
                    ' spaces in arrEnumA.
                    arr01(8) = "Text1÷   Material: ÷ ."
                    arr01(9) = "Wert1÷SW-Material@÷ ."
                    arr01(10) = "Text2÷---÷ ."
                    arr01(11) = "Wert2÷0~0÷ ."
                    arr01(12) = "Text3÷Gewicht: ÷ ."
                    arr01(13) = "Wert3÷SW-Mass@÷ ."
                    arr01(14) = "Text4÷0~0÷ ."
                    arr01(15) = "Wert4÷0~0÷ ."

                    ReDim Preserve arr02(48) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True÷ Alle"
                    arr02(1) = "0÷False÷ Alle"
                    arr02(2) = "1÷True÷ Alle - abgeleitete"
                    arr02(3) = "1÷False÷ Alle - abgeleitete"
                    arr02(4) = "2÷True÷ Benutzerdefinierte"
                    arr02(5) = "2÷False÷ Benutzerdefiniert"
                    arr02(6) = "3÷True÷ Standard"
                    arr02(7) = "3÷False÷ Standard"
                    arr02(8) = "4÷True÷ StandardSM-FLAT - PATTERN (Blechteile)"
                    arr02(9) = "4÷False÷ StandardSM-FLAT - PATTERN (Blechteile)"
                    arr02(10) = "5÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arr02(11) = "5÷AktKonf÷ Nur aktive Konfiguration"
                    arr02(12) = "6÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arr02(13) = "7÷64÷ Datum"
                    arr02(14) = "7÷5÷ Nummer doppelt"
                    arr02(15) = "7÷3÷ Nummer"
                    arr02(16) = "7÷30÷ Text"
                    arr02(17) = "7÷0÷ nicht definiert"
                    arr02(18) = "7÷11÷ YesOrNo"
                    arr02(19) = "8÷0~0÷ Text-1 nicht aktualisieren oder unten schreiben"
                    arr02(20) = "9÷0~0÷ nicht eingeben"
                    arr02(21) = "9÷ActDocName÷ Dokumentname"
                    arr02(22) = "9÷Dicke÷ nur Blechteile"
                    arr02(23) = "9÷SW-Density@÷ ."
                    arr02(24) = "9÷SW-Mass@÷ ."
                    arr02(25) = "9÷SW-Material@÷ ."
                    arr02(26) = "9÷SW-SurfaceArea@÷ ."
                    arr02(27) = "9÷SW-Volume@÷ ."
                    arr02(28) = "10÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arr02(29) = "11÷0~0÷ nicht eingeben"
                    arr02(30) = "11÷Dicke÷ ."
                    arr02(31) = "11÷SW-Density@÷ ."
                    arr02(32) = "11÷SW-Mass@÷ ."
                    arr02(33) = "11÷SW-Material@÷ ."
                    arr02(34) = "11÷SW-SurfaceArea@÷ ."
                    arr02(35) = "12÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arr02(36) = "13÷0~0÷ nicht eingeben"
                    arr02(37) = "13÷Dicke÷ ."
                    arr02(38) = "13÷SW-Density@÷ ."
                    arr02(39) = "13÷SW-Mass@÷ ."
                    arr02(40) = "13÷SW-Material@÷ ."
                    arr02(41) = "13÷SW-SurfaceArea@÷ ."
                    arr02(42) = "14÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arr02(43) = "15÷0~0÷ nicht eingeben"
                    arr02(44) = "15÷Dicke÷ ."
                    arr02(45) = "15÷SW-Density@÷ ."
                    arr02(46) = "15÷SW-Mass@÷ ."
                    arr02(47) = "15÷SW-Material@÷ ."
                    arr02(48) = "15÷SW-SurfaceArea@÷ ."

                ' The first six labels and choice rows 0 to 11 repeat those of "Dokument
                ' Eigenschaften". The remaining groups cover table name, overwrite and delete.
                ' Rows 15 to 18 have a fourth field, which the filter drops. That gives 19 rows,
                ' hence the bound 18.
                Case "Dokument Eigenschaften aus Tabelle"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"Yes", "Yes", "Yes"} 'Spalte3 Mit Datentype und Aktive 
                    ReDim Preserve arr01(8) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Konfiguration-Alle÷True÷ ."
                    arr01(1) = "Konfiguration-abgeleitete÷False÷ ."
                    arr01(2) = "Konfiguration-Benutzerdefiniert÷False÷ ."
                    arr01(3) = "Konfiguration-Standard÷False÷ ."
                    arr01(4) = "Abgeleitete-StandardSM-FLAT-PATTERN÷False÷ ."
                    arr01(5) = "Konfigurationen÷0~0÷ ."
                    arr01(6) = "Tabellenname÷Tabelle A÷ ."
                    arr01(7) = "Werte überschreiben÷True÷ ."
                    arr01(8) = "Andere Eigenschaften löschen÷True÷ ."

                    ReDim Preserve arr02(18) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True÷ Alle"
                    arr02(1) = "0÷False÷ Alle"
                    arr02(2) = "1÷True÷ Alle - abgeleitete"
                    arr02(3) = "1÷False÷ Alle - abgeleitete"
                    arr02(4) = "2÷True÷ Benutzerdefinierte"
                    arr02(5) = "2÷False÷ Benutzerdefiniert"
                    arr02(6) = "3÷True÷ Standard"
                    arr02(7) = "3÷False÷ Standard"
                    arr02(8) = "4÷True÷ StandardSM-FLAT - PATTERN (Blechteile)"
                    arr02(9) = "4÷False÷ StandardSM-FLAT - PATTERN (Blechteile)"
                    arr02(10) = "5÷0~0÷ nicht aktualisieren oder unten schreiben"
                    arr02(11) = "5÷AktKonf÷ Nur aktive Konfiguration"
                    arr02(12) = "6÷Tabelle A÷ ."
                    arr02(13) = "6÷Tabelle B÷ ."
                    arr02(14) = "6÷Tabelle C÷ ."
                    arr02(15) = "7÷True÷ Vorhandene Eigenschaften überschreiben÷ ."
                    arr02(16) = "7÷False÷ Vorhandene Eigenschaften nicht überschreiben÷ ."
                    arr02(17) = "8÷True÷ Andere Eigenschaften löschen÷ ."
                    arr02(18) = "8÷False÷ Andere Eigenschaften nicht löschen÷ ."

                ' There is one label and one choice, so intEnum 0 returns {"100÷ Set 100"}.
                Case "SetUserPreferenceInteger"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"Yes", "Yes", "Yes"} 'Spalte3 Mit Datentype und Aktive
                    ReDim Preserve arr01(0) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "swLineFontTangentEdgesStyle÷0÷ ."

                    ReDim Preserve arr02(0) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷100÷ Set 100"

                ' In this branch arr03 is set after the tables. The order is harmless, because
                ' arrTypA is copied only after End Select.
                Case "Komponente der Baugruppe speichern"
                    '-----------------------------------------------------------------------------------------------
                    ReDim Preserve arr01(0) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Ordner aktualisieren÷True÷ ."

                    ReDim Preserve arr02(1) 'Spalte2 Arrary mit Enum
                    ' The value field here is "True " with a trailing space, and Split does not
                    ' trim. The returned value therefore differs from the label default "True".
                    arr02(0) = "0÷True ÷ Ordner aktualisieren"
                    arr02(1) = "0÷False ÷  Ordner nicht aktualisieren"

                    arr03 = {"No", "Yes", "No"} 'Spalte3 Mit Datentype und Aktive

                ' There are two True/False labels with flags Yes, No, No. The choice values carry
                ' the same trailing space as in the branch above.
                Case "GewindeSpeichern"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"Yes", "No", "No"}
                    ReDim Preserve arr01(1) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "STEP 3D÷True÷ ."
                    arr01(1) = "PDF 2D÷True÷ ."

                    ReDim Preserve arr02(3) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True ÷ STEP speichern"
                    arr02(1) = "0÷False ÷ STEP nicht  speichern"
                    arr02(2) = "1÷True ÷ PDF 2D speichern"
                    arr02(3) = "1÷False ÷ PDF 2D nicht  speichern"

                Case "Modelldokumentart"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"Yes", "Yes", "No"}
                    ReDim Preserve arr01(1) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Eigenschaften÷-x-÷ ."
                    arr01(1) = "Eigenschaften Blechdicke÷-x-÷ ."

                ' There is a single scope label, so intEnum 0 returns Ansicht, Blatt and Dokument
                ' and any other index returns Nothing.
                Case "Stückliste mit Ansichten verbinden"
                    '-----------------------------------------------------------------------------------------------
                    arr03 = {"No", "No", "Yes"}
                    ReDim Preserve arr01(0) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Bereich÷Blatt÷ ."

                    ReDim Preserve arr02(2) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷Ansicht÷ active Ansicht"
                    arr02(1) = "0÷Blatt÷ actives Blatt"
                    arr02(2) = "0÷Dokument÷ actives Dokument"

                ' There are 17 labels. Groups 15 and 16 offer position expressions such as
                ' "Width-0.01". This method only passes them on as text and evaluates nothing. The
                ' defaults AnchorX "Width-0.01" and AnchorY "Height-0.01" match rows 52 and 58.
                ' That gives 62 rows, hence the bound 61.
                Case "Stückliste Einfügen"
                    arr03 = {"No", "No", "Yes"}
                    ReDim Preserve arr01(16) 'Spalte1 Arrary mit Labels Bereich
                    arr01(0) = "Ankerpunkt verwenden÷True÷ ."
                    arr01(1) = "Pos-X÷0÷ ."
                    arr01(2) = "Pos-Y÷0÷ ."
                    arr01(3) = "AnchorType÷2÷ ."
                    arr01(4) = "Stückliste Type÷2÷ ."
                    arr01(5) = "Configuration÷Ansicht÷ ."
                    ' Settings.StListeA is read on each call, and this default is the same value
                    ' as choice row 28.
                    arr01(6) = "TableTemplate÷" & Settings.StListeA & "÷ ."
                    arr01(7) = "Hidden÷False÷ ."
                    arr01(8) = "Nummerierung÷1÷ ."
                    arr01(9) = "Detaillierte Schnittliste÷False÷ ."
                    arr01(10) = "Baugruppenanordnung folgen÷True÷ ."
                    arr01(11) = "Als eine Positionsnummer anzeigen÷True÷ ."
                    arr01(12) = "Vorhandene Stückliste löschen÷True÷ ."
                    arr01(13) = "Bereich÷Blatt÷ ."
                    arr01(14) = "Alle Ansichte÷True÷ ."
                    arr01(15) = "AnchorX÷Width-0.01÷ ."
                    arr01(16) = "AnchorY÷Height-0.01÷ ."

                    ReDim Preserve arr02(61) 'Spalte2 Arrary mit Enum
                    arr02(0) = "0÷True÷ Ankerpunkt verwenden"     'Nr, Option, Labeltext, Ohne Wert
                    arr02(1) = "0÷False÷ Ankerpunkt nicht verwenden"
                    arr02(2) = "1÷0÷ x Breite"
                    arr02(3) = "1÷0.2÷ x Breite"
                    arr02(4) = "1÷0.4÷ x Breite"
                    arr02(5) = "1÷0.6÷ x Breite"
                    arr02(6) = "1÷0.8÷ x Breite"
                    arr02(7) = "1÷0.9÷ x Breite"
                    arr02(8) = "1÷0.95÷ x Breite"
                    arr02(9) = "1÷1.05÷ x Breite"
                    arr02(10) = "1÷1.1÷ x Breite"
                    arr02(11) = "2÷0÷ x Höhe"
                    arr02(12) = "2÷0.1÷ x Höhe"
                    arr02(13) = "2÷0.2÷ x Höhe"
                    arr02(14) = "2÷0.4÷ x Höhe"
                    arr02(15) = "2÷0.5÷ x Höhe"
                    arr02(16) = "2÷0.6÷ x Höhe"
                    arr02(17) = "2÷0.8÷ x Höhe"
                    arr02(18) = "2÷0.9÷ x Höhe"
                    arr02(19) = "2÷0.95÷ x Höhe"
                    arr02(20) = "3÷1÷ TopLeft"
                    arr02(21) = "3÷2÷ TopRight"
                    arr02(22) = "3÷3÷ BottomLeft"
                    arr02(23) = "3÷4÷ BottomRight"
                    arr02(24) = "4÷1÷ Nur Teile"
                    arr02(25) = "4÷2÷ Nur oberste Ebene"
                    arr02(26) = "4÷3÷ Mit Einzug"
                    arr02(27) = "5÷Ansicht÷ Konfiguration von der aktiven Ansicht"
                    arr02(28) = "6÷" & Settings.StListeA & "÷ ."
                    arr02(29) = "6÷" & Settings.StListeB & "÷ ."
                    arr02(30) = "6÷" & Settings.StListeC & "÷ ."
                    arr02(31) = "7÷True÷ ausgeblendet"
                    arr02(32) = "7÷False÷ nicht ausgeblendet"
                    arr02(33) = "8÷0÷ Keine Nummerierung"
                    arr02(34) = "8÷1÷ Detaillierte Nummerierung"
                    arr02(35) = "8÷2÷ Grobnummerierung"
                    arr02(36) = "8÷3÷ IndentedBOMNotSet"
                    arr02(37) = "9÷True÷ mit Detaillierte Schnittliste"
                    arr02(38) = "9÷False÷ ohne Detaillierte Schnittliste"
                    arr02(39) = "10÷True÷ folgen"
                    arr02(40) = "10÷False÷ nicht folgen"
                    arr02(41) = "11÷True÷ eine Positionsnummer"
                    arr02(42) = "11÷False÷ verschiedene Positionsnummer"
                    arr02(43) = "12÷True÷ andere Stückliste löschen"
                    arr02(44) = "12÷False÷ andere Stückliste nicht löschen"
                    arr02(45) = "13÷Ansicht÷ aktive Ansicht"
                    arr02(46) = "13÷Blatt÷ Aktives Blatt"
                    arr02(47) = "13÷Dokument÷ Aktives Dokument"
                    arr02(48) = "14÷True÷ Alle Ansichte mit Stückliste verknüpfen"
                    arr02(49) = "14÷False÷ Ansichte mit Stückliste nicht verknüpfen"
                    arr02(50) = "15÷0-0.01÷ Position"
                    arr02(51) = "15÷0+0.01÷ Position"
                    arr02(52) = "15÷Width-0.01÷ Position"
                    arr02(53) = "15÷Width+0.01÷ Position"
                    arr02(54) = "15÷Width*0.05÷ Position"
                    arr02(55) = "15÷Width*0.95÷ Position"
                    arr02(56) = "16÷0-0.01÷ Position"
                    arr02(57) = "16÷0+0.01÷ Position"
                    arr02(58) = "16÷Height-0.01÷ Position"
                    arr02(59) = "16÷Height+0.01÷ Position"
                    arr02(60) = "16÷Height*0.01÷ Position"
                    arr02(61) = "16÷Height*0.95÷ Position"

                Case Else
                    ' The unknown name is shown on its own line. Exit Sub inside the Try returns
                    ' before arrTypA is set, so all three ByRef arguments keep the caller's
                    ' values.
                    MessageBox.Show("Kommandname ist falsch!   " & vbNewLine & ComName)
                    Exit Sub
            End Select

            ' arrTypA is assigned before the loops. If a loop throws, the caller already has the
            ' new flags, while arrEnumA and arrEnumWertA may still hold what was passed in.
            arrTypA = arr03

            'Spalte1 Arrary mit Labels Bereich
            Dim astr() As String = Nothing
            ' n_a counts the output rows. Every label row is kept, so astr ends up the same length
            ' and order as arr01, and entry i matches choice group i.
            Dim n_a As Integer = -1
            For i As Integer = 0 To arr01.GetUpperBound(0)
                ' Strings.Split splits on the whole "÷" string and keeps the spaces. A row with
                ' fewer than three fields makes the index 2 access throw into the handler. A row
                ' with more than three fields loses the extras.
                Dim sarr = Split(arr01(i), "÷")
                n_a = n_a + 1
                ' ReDim Preserve copies the array for each row it adds. This is cheap at these
                ' sizes and keeps the result sized to exactly the rows written.
                ReDim Preserve astr(n_a)
                astr(n_a) = sarr(0) & "÷" & sarr(1) & "÷" & sarr(2)
            Next
            arrEnumA = astr

            'Spalte2 Arrary mit Enum
            Dim bstr() As String = Nothing
            ' n_a is reset so that bstr is filled from index 0, independently of the label count.
            n_a = -1
            For i As Integer = 0 To arr02.GetUpperBound(0)
                Dim sarr = Split(arr02(i), "÷")
                ' The string field is converted to a number for this comparison, so "10" does not
                ' match intEnum 1 even though it starts with "1". A first field that does not read
                ' as a number throws InvalidCastException, which goes to the handler.
                If (intEnum = sarr(0)) Then
                    n_a = n_a + 1
                    ReDim Preserve bstr(n_a)
                    ' Only value and text are kept. The index is dropped because every kept row
                    ' shares it, and any fourth field is discarded.
                    bstr(n_a) = sarr(1) & "÷" & sarr(2)
                End If
            Next

            ' If no row matched, bstr is still Nothing, so arrEnumWertA becomes Nothing rather
            ' than an empty array. Callers must test for Nothing. For example, intEnum 3 with
            ' "Dokument Zeichnung Struktur" gives Nothing.
            arrEnumWertA = bstr

        Catch ex As Exception
            ' The method name prefixes the message. The error is not rethrown, and ByRef arguments
            ' assigned before the failure keep their new values.
            MessageBox.Show("ArrEnumWertDefault:  " & ex.Message)
        End Try

    End Sub

End Class
End Namespace
