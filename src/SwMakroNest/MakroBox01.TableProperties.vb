' Writes custom properties from one of three stored settings tables into chosen configurations of
' the active SolidWorks part or assembly, driven by name/value option pairs.
' EigenschaftenAusTabelle calls ActivatedDoc, then works on IswModel and ActDocTyp. It reads the
' options, builds a list of configuration names, and parses the chosen table into parallel name,
' type and value arrays. It then activates and rebuilds each listed configuration and adds,
' overwrites or deletes properties through that configuration's custom property manager, logging
' each step into lstNestSw. At the end it shows the configuration that was active at the start
' again.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.IO.File
Imports System.Drawing.Printing

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits Form

    ''' <summary>
    ''' ArrEnumName and ArrEnumWert are read as parallel arrays from index 0 up to ArrEnumName's
    ''' upper bound, so ArrEnumWert must be at least as long.
    ''' </summary>
    Private Sub EigenschaftenAusTabelle(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ActivatedDoc(lstNestSw)
        Dim VarianteAbgeleitet As String
        Dim VarianteBenutzerdefiniert As String
        Dim VarianteStandard As String
        Dim FlatPat As String
        Dim Konfiguration As String
        Dim Tabellenname As String
        Dim EigenschaftÜberschreiben As String
        Dim AndereEigenschaftenLöschen As String
        Dim BlechDickeEig As String
        Dim Bibliotheksbauteil As Boolean
        Dim cusPropMgr As ICustomPropertyManager
        Dim ThicknessX As Double
        Dim intI As Integer
        Dim intEigZehl As Integer
        Dim intRes As Long
        Dim intZa As Integer
        Dim Raus As Long
        Dim lIsNull As Object
        Dim strStdWerkst As String
        Dim BlechTyp As String
        Dim strStpDat() As String
        Dim strBlechTypIntern() As String
        Dim strResBie() As String
        Dim strTxt As String
        Dim StrNeueKonf() As String
        Dim StrNeueKonfAb() As String
        Dim Configuration As Configuration
        Dim ZA01 As Integer
        Dim IntZ1 As Integer
        Dim FeatKonfName As String
        Dim swFeat As IFeature
        Dim swFeat0 As IFeature
        Dim swFeatListe() As IFeature
        Dim swBaseFlangeFeatureData As IBaseFlangeFeatureData
        Dim lEigTyp As Int32
        Dim myValOut As String
        Dim vTest As String
        Dim iEnum As Integer
        Dim BlechTypIntern As String
        Dim ArrBlechtypRund As Long
        Dim EigKonf() As String
        Dim SDX() As String
        Dim SDZ() As String
        Dim ArrEigSW() As String

        ' Drawings are refused with a message before any option is read or any property touched.
        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nicht für SLDDRW !!!")
            Exit Sub
        End If


        ' Each option starts empty, so a name missing from the pairs leaves its switch off or its
        ' text empty.
        BlechDickeEig = ""
        VarianteAbgeleitet = ""
        VarianteBenutzerdefiniert = ""
        VarianteStandard = ""
        FlatPat = ""
        Konfiguration = ""
        Tabellenname = ""
        EigenschaftÜberschreiben = ""
        AndereEigenschaftenLöschen = ""

        Try
            ' Pairs match by exact name, and unknown names are ignored. When a name repeats, the
            ' last value wins. "Konfiguration-Alle" lands in BlechDickeEig as written, and
            ' "Konfigurationen" is tested twice with the same effect.
            For iEnum = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(iEnum) = "Konfiguration-Alle" Then
                    BlechDickeEig = ArrEnumWert(iEnum)
                End If

                If ArrEnumName(iEnum) = "Konfiguration-abgeleitete" Then
                    VarianteAbgeleitet = ArrEnumWert(iEnum)
                End If

                If ArrEnumName(iEnum) = "Konfiguration-Benutzerdefiniert" Then
                    VarianteBenutzerdefiniert = ArrEnumWert(iEnum)
                End If

                If ArrEnumName(iEnum) = "Konfiguration-Standard" Then
                    VarianteStandard = ArrEnumWert(iEnum)
                End If

                If ArrEnumName(iEnum) = "Abgeleitete-StandardSM-FLAT-PATTERN" Then
                    FlatPat = ArrEnumWert(iEnum)
                End If

                If ArrEnumName(iEnum) = "Konfigurationen" Then
                    Konfiguration = ArrEnumWert(iEnum)
                End If

                If ArrEnumName(iEnum) = "Tabellenname" Then
                    Tabellenname = ArrEnumWert(iEnum)
                End If

                If ArrEnumName(iEnum) = "Werte überschreiben" Then
                    EigenschaftÜberschreiben = ArrEnumWert(iEnum)
                End If

                If ArrEnumName(iEnum) = "Andere Eigenschaften löschen" Then
                    AndereEigenschaftenLöschen = ArrEnumWert(iEnum)
                End If

                If ArrEnumName(iEnum) = "Konfigurationen" Then
                    Konfiguration = ArrEnumWert(iEnum)
                End If
            Next

            'Konfigurationen bekommen
            ReDim StrNeueKonf(0)
            ' StrNeueKonfAb holds every configuration name of the model. StrNeueKonf is filled
            ' below with the names to process. intEigZehl is its last used index and starts at -1,
            ' so the first name overwrites the slot made by ReDim. If no option adds a name, that
            ' single unset slot remains and the loop below still runs once.
            StrNeueKonfAb = IswModel.GetConfigurationNames()
            intEigZehl = -1
            'aktuelle Konfiguration
            Configuration = IswModel.GetActiveConfiguration()
            ' strStdWerkst keeps the active configuration name, both for the "AktKonf" option and
            ' for showing it again at the end.
            strStdWerkst = Configuration.Name
            Select Case ActDocTyp

                ' 1 and 2 are swDocPART and swDocASSEMBLY. The switches append in a fixed order,
                ' so Konfigurationen "A;B" with flat pattern and Standard on gives
                ' {"A","B","StandardSM-FLAT-PATTERN","Standard"}. Nothing removes duplicates, so a
                ' name added twice is processed twice.
                Case 1, 2  'Fall von Baugruppe oder Teil
                    'Konfiguration aus Eigenschaft
                    If Not Konfiguration = "0~0" And Not Konfiguration = "AktKonf" Then
                        ' "0~0" and "AktKonf" skip the explicit list. Otherwise each
                        ' semicolon-separated piece becomes a name, including an empty piece from
                        ' a trailing semicolon, as in "A;" giving "A" and "".
                        strResBie = Split(Konfiguration, ";")
                        For intZa = 0 To strResBie.GetUpperBound(0)
                            intEigZehl = intEigZehl + 1
                            ReDim Preserve StrNeueKonf(intEigZehl)
                            StrNeueKonf(intEigZehl) = strResBie(intZa)
                        Next
                    End If
                    'Flatpat
                    If FlatPat = "True" Then
                        intEigZehl = intEigZehl + 1
                        ReDim Preserve StrNeueKonf(intEigZehl)
                        StrNeueKonf(intEigZehl) = "StandardSM-FLAT-PATTERN"
                    End If
                    'Variante-Standart
                    If VarianteStandard = "True" Then
                        intEigZehl = intEigZehl + 1
                        ReDim Preserve StrNeueKonf(intEigZehl)
                        StrNeueKonf(intEigZehl) = "Standard"
                    End If
                    'Variante-Benutzerdefinierte
                    If VarianteBenutzerdefiniert = "True" Then
                        intEigZehl = intEigZehl + 1
                        ReDim Preserve StrNeueKonf(intEigZehl)
                        ' An empty configuration name makes CustomPropertyManager below address
                        ' the document-level property set rather than a configuration.
                        StrNeueKonf(intEigZehl) = ""
                    End If
                    'Varianten-Abgeleitete
                    If VarianteAbgeleitet = "True" Then
                        ' Only derived configurations are added here; the flat-pattern
                        ' configuration is left to the FlatPat option.
                        For ZA01 = 0 To StrNeueKonfAb.GetUpperBound(0)
                            Configuration = IswModel.GetConfigurationByName(StrNeueKonfAb(ZA01))
                            If Configuration.IsDerived Then
                                If Not StrNeueKonfAb(ZA01) = "StandardSM-FLAT-PATTERN" Then
                                    intEigZehl = intEigZehl + 1
                                    ReDim Preserve StrNeueKonf(intEigZehl)
                                    StrNeueKonf(intEigZehl) = StrNeueKonfAb(ZA01)
                                End If
                            End If
                        Next
                    End If
                    'Alle Konfigurationen array füllen
                    If BlechDickeEig = "True" Then
                        ' This option discards everything collected above and takes all
                        ' configuration names. Only the empty document-level entry is appended
                        ' again when requested, and ReDim Preserve then copies into a new array,
                        ' so StrNeueKonfAb is not extended.
                        StrNeueKonf = StrNeueKonfAb
                        If VarianteBenutzerdefiniert = "True" Then
                            intEigZehl = StrNeueKonf.GetUpperBound(0) + 1
                            ReDim Preserve StrNeueKonf(intEigZehl)
                            StrNeueKonf(intEigZehl) = ""
                        End If
                    End If
                    ' Because it is tested last, AktKonf overrides every other selection by
                    ' cutting the list to one element, the configuration active at the start.
                    If Konfiguration = "AktKonf" Then
                        ReDim Preserve StrNeueKonf(0)
                        StrNeueKonf(0) = strStdWerkst
                    End If

                Case 3 'Fall von Zeichnung
                    ReDim Preserve StrNeueKonfAb(0)
                    StrNeueKonfAb(0) = ""

                Case Else
                    ' Any other document type stops here, before any property is written.
                    MessageBox.Show("Dokument Typ unbekant !!!")
                    Exit Sub
            End Select

            ThicknessX = 0
            BlechTyp = "-x-"
            strTxt = "-x-"
            myValOut = "-x-"

            If ActDocTyp = swDocumentTypes_e.swDocPART Then 'Teil


                ' For parts the feature tree is walked once to derive BlechTyp and ThicknessX.
                ' They stay "-x-" and 0 without sheet-metal features, become "LT" once a base
                ' flange is found, and become "LKT" if any listed sheet-metal feature has a
                ' SketchBend or OneBend sub-feature.
                swFeat0 = IswModel.FirstFeature()
                ReDim swFeatListe(0)

                Do While Not IsNothing(swFeat0)

                    ' The ThicknessX = 0 test makes the first base flange with a nonzero thickness
                    ' the one that counts.
                    If swFeat0.GetTypeName2() = "SMBaseFlange" And ThicknessX = 0 Then
                        BlechTyp = "LT"
                        FeatKonfName = swFeat0.Name
                        swBaseFlangeFeatureData = swFeat0.IGetDefinition

                        ThicknessX = swBaseFlangeFeatureData.Thickness

                        ' Rounds the thickness to six decimals through a Long: 0.0020000000004
                        ' times 1000000 gives 2000.0000004, CLng gives 2000, and dividing back
                        ' gives 0.002.
                        ArrBlechtypRund = CLng(ThicknessX * 1000000)
                        ThicknessX = ArrBlechtypRund / 1000000
                    End If

                    If swFeat0.GetTypeName2() = "SMBaseFlange" Or swFeat0.GetTypeName2() = "EdgeFlange" Or
                       swFeat0.GetTypeName2() = "FlattenBends" Or swFeat0.GetTypeName2() = "ProcessBends" Then
                        swFeat = swFeat0.GetFirstSubFeature()

                        Do While Not IsNothing(swFeat)


                            If swFeat.GetTypeName2() = "SketchBend" Or swFeat.GetTypeName2() = "OneBend" Then
                                BlechTyp = "LKT"
                            End If
                            swFeat = swFeat.GetNextSubFeature()

                        Loop

                    End If

                    swFeat0 = swFeat0.GetNextFeature()

                Loop

            End If

            ' EigKonf always has ten slots. If Tabellenname matches none of the three table names,
            ' the slots stay Nothing, Split yields one empty part for each, and no property is
            ' parsed.
            ReDim EigKonf(9)
            ReDim SDX(0)
            ReDim SDZ(0)
            ReDim ArrEigSW(0)

            ' The three blocks are mutually exclusive, since each needs the exact table name.
            If Tabellenname = "Tabelle A" Then
                EigKonf(0) = Settings.EigTblA_0
                EigKonf(1) = Settings.EigTblA_1
                EigKonf(2) = Settings.EigTblA_2
                EigKonf(3) = Settings.EigTblA_3
                EigKonf(4) = Settings.EigTblA_4
                EigKonf(5) = Settings.EigTblA_5
                EigKonf(6) = Settings.EigTblA_6
                EigKonf(7) = Settings.EigTblA_7
                EigKonf(8) = Settings.EigTblA_8
                EigKonf(9) = Settings.EigTblA_9

            End If

            If Tabellenname = "Tabelle B" Then
                EigKonf(0) = Settings.EigTblB_0
                EigKonf(1) = Settings.EigTblB_1
                EigKonf(2) = Settings.EigTblB_2
                EigKonf(3) = Settings.EigTblB_3
                EigKonf(4) = Settings.EigTblB_4
                EigKonf(5) = Settings.EigTblB_5
                EigKonf(6) = Settings.EigTblB_6
                EigKonf(7) = Settings.EigTblB_7
                EigKonf(8) = Settings.EigTblB_8
                EigKonf(9) = Settings.EigTblB_9

            End If

            If Tabellenname = "Tabelle C" Then
                EigKonf(0) = Settings.EigTblC_0
                EigKonf(1) = Settings.EigTblC_1
                EigKonf(2) = Settings.EigTblC_2
                EigKonf(3) = Settings.EigTblC_3
                EigKonf(4) = Settings.EigTblC_4
                EigKonf(5) = Settings.EigTblC_5
                EigKonf(6) = Settings.EigTblC_6
                EigKonf(7) = Settings.EigTblC_7
                EigKonf(8) = Settings.EigTblC_8
                EigKonf(9) = Settings.EigTblC_9
            End If

            'Úmwandlung der Eigenschaft in eine Stringtabelle mit den 3 Einträgen "EigenschaftName, EigenschaftTyp, Eigenschaftwert(Formel)
            intEigZehl = -1
            ' Each setting must split on ÷ into exactly three non-empty parts: property name, type
            ' and value. "Dicke÷÷x" has an empty type, and a value containing another ÷ yields
            ' four parts; both are skipped. Kept entries share one index across SDX, SDZ and
            ' ArrEigSW.
            For intI = 0 To 9
                strStpDat = Split(EigKonf(intI), "÷")
                If strStpDat.GetUpperBound(0) = 2 Then
                    If Not strStpDat(0) = "" And Not strStpDat(1) = "" And Not strStpDat(2) = "" Then
                        intEigZehl = intEigZehl + 1
                        ReDim Preserve SDX(intEigZehl)
                        ReDim Preserve SDZ(intEigZehl)
                        ReDim Preserve ArrEigSW(intEigZehl)
                        SDX(intEigZehl) = strStpDat(0)
                        SDZ(intEigZehl) = strStpDat(1)
                        ArrEigSW(intEigZehl) = strStpDat(2)
                    End If
                End If
            Next

            'Schleife definiert durch anzahl der Konfigurationen
            'Schleife definiert durch Werte der Tabelle in konfiguration1 schreiben.
            ReDim strBlechTypIntern(0)
            ' For each configuration the steps are: activate and rebuild it so linked values
            ' resolve for it, record its existing property names, optionally delete extras, then
            ' write the table entries.
            For IntZ1 = 0 To StrNeueKonf.GetUpperBound(0)
                ' Raus is the last index of this configuration's names in strBlechTypIntern, and
                ' -1 means it has none. Only indexes 0 to Raus are read, so longer leftovers from
                ' an earlier configuration are ignored.
                Raus = -1
                ' The result of ShowConfiguration2 goes into Bibliotheksbauteil only for the log
                ' line; the variable is reused below as a found flag.
                Bibliotheksbauteil = IswModel.ShowConfiguration2(StrNeueKonf(IntZ1))
                IswModel.EditRebuild3()


                lstNestSw.Items.Add("------------------------------------------------------------- " & Bibliotheksbauteil & "         " & StrNeueKonf(IntZ1))
                cusPropMgr = IswModel.Extension.CustomPropertyManager(StrNeueKonf(IntZ1))

                ' When GetNames returns Nothing, the recording loop is skipped and Raus stays -1,
                ' which later forces every table entry to be written.
                lIsNull = cusPropMgr.GetNames()
                If Not IsNothing(lIsNull) Then

                    'Vorhandene Eigenschaften der Konfiguration
                    For ZA01 = LBound(lIsNull) To UBound(lIsNull)
                        ' Each existing name is stored at index Raus, so Raus ends as the count of
                        ' names minus one.
                        Raus = Raus + 1
                        ReDim Preserve strBlechTypIntern(Raus)
                        strBlechTypIntern(Raus) = lIsNull(ZA01)
                        vTest = lIsNull(ZA01)
                        lEigTyp = cusPropMgr.GetType2(vTest)
                        BlechTypIntern = ""
                        myValOut = ""
                        cusPropMgr.Get2(vTest, BlechTypIntern, myValOut)
                    Next

                End If

                ' Only the text True switches the flag on; an empty or missing entry leaves it off.
                If AndereEigenschaftenLöschen = "True" Then
                    'Eigenschaften in der Konfiguration löschen, die nicht in der Tabelle sind
                    For ZA01 = 0 To Raus
                        ' Bibliotheksbauteil acts as a found flag here. Each existing property
                        ' whose name matches no SDX entry is deleted.
                        Bibliotheksbauteil = False
                        For intZa = 0 To SDX.GetUpperBound(0)
                            If SDX(intZa) = strBlechTypIntern(ZA01) Then
                                Bibliotheksbauteil = True
                            End If
                        Next
                        If Bibliotheksbauteil = False Then
                            cusPropMgr.Delete2(strBlechTypIntern(ZA01))
                        End If
                    Next
                End If

                'Eigenschaften aus Tabelle schreiben
                'Sind Eigenschaften in Konfiguration?
                For intZa = 0 To SDX.GetUpperBound(0)

                    lstNestSw.Items.Add("-----------------------" & intZa)
                    strTxt = Nothing
                    ' Every table property is written when overwriting is on or the configuration
                    ' had no properties. Otherwise the Else branch adds only names that are
                    ' missing and leaves existing values untouched.
                    If EigenschaftÜberschreiben = "True" Or Raus < 0 Then
                        strTxt = ArrEigSW(intZa)
                        ' A value starting with SW- becomes a quoted link of value, configuration
                        ' and ActDocNameExt. For example, SW-Mass in configuration Standard gives
                        ' SW-Mass@Standard@ followed by ActDocNameExt, all inside double quotes.
                        ' For the empty document-level name, the middle part is empty.
                        If Strings.Left(ArrEigSW(intZa), 3) = "SW-" Then
                            strTxt = Chr(34) & ArrEigSW(intZa) & "@" & StrNeueKonf(IntZ1) & "@" & ActDocNameExt & Chr(34)
                        End If
                        ' SDZ must hold integer text, because CInt throws on anything else and the
                        ' catch then ends the whole run. DeleteAndAdd replaces a same-named
                        ' property together with its type. Only a nonzero result is logged.
                        intRes = cusPropMgr.Add3(SDX(intZa), CInt(SDZ(intZa)), strTxt, swCustomInfoAddOption_e.swCustomPropertyDeleteAndAdd)
                        If CBool(intRes) Then lstNestSw.Items.Add("intRes  = " & intRes & "         " & strTxt)
                        myValOut = ""
                        ' The value is read back into strTxt for the log; the next configuration
                        ' keeps the table text.
                        cusPropMgr.Get2(SDX(intZa), strTxt, myValOut)

                        lstNestSw.Items.Add("Name: " & SDX(intZa) & "    Value: " & strTxt & "    Resolved value: " & myValOut)
                    Else
                        ' This compares against the names recorded before the optional delete
                        ' step, so a deleted property still counts as present. That cannot hide a
                        ' table entry, because only names absent from SDX were deleted.
                        Bibliotheksbauteil = False
                        For ZA01 = 0 To Raus

                            If SDX(intZa) = strBlechTypIntern(ZA01) Then
                                Bibliotheksbauteil = True
                            End If
                        Next

                        If Bibliotheksbauteil = False Then
                            cusPropMgr.Get4(SDX(intZa), False, strTxt, myValOut)
                            strTxt = ArrEigSW(intZa)
                            If Strings.Left(ArrEigSW(intZa), 3) = "SW-" Then
                                strTxt = Chr(34) & ArrEigSW(intZa) & "@" & StrNeueKonf(IntZ1) & "@" & ActDocNameExt & Chr(34)
                            End If
                            intRes = cusPropMgr.Add3(SDX(intZa), CInt(SDZ(intZa)), strTxt, swCustomInfoAddOption_e.swCustomPropertyDeleteAndAdd)
                            If CBool(intRes) Then lstNestSw.Items.Add("intRes  = " & intRes & "         " & strTxt)
                            myValOut = ""
                            cusPropMgr.Get2(SDX(intZa), strTxt, myValOut)

                            lstNestSw.Items.Add("Name: " & SDX(intZa) & "    Value: " & strTxt & "    Resolved value: " & myValOut)
                        End If
                    End If

                Next

            Next

            'Ursprüngliche Konfiguration auswählen und aktualisieren
            IswModel.ShowConfiguration2(strStdWerkst)
            ' Together with the ShowConfiguration2 call above, this returns the model to the
            ' configuration that was active at the start and rebuilds it.
            IswModel.EditRebuild3()

        Catch ex As Exception
            ' Any exception ends the whole run here and only its message is logged. Later steps,
            ' including showing the starting configuration again, do not run, so the model can
            ' stay on the last configuration shown.
            lstNestSw.Items.Add("EigenschaftenAusTabelle: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
