' Applies one of three stored property tables (A, B or C) to the custom properties of the active
' part or assembly, once for each selected configuration. EigenschaftenAusTabelle reads its
' options by name from parallel name and value arrays and turns them into a list of configuration
' names. It then parses the chosen table's ten settings entries into parallel name, type and value
' arrays. For each configuration it shows and rebuilds the model, collects the existing property
' names, optionally deletes those not in the table, then adds or overwrites table properties and
' logs every result to lstNestSw. At the end the configuration that was active at the start is
' shown again.
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.SWPublished
Imports System.Data.SQLite

Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Entries of ArrEnumName and ArrEnumWert at the same index form one option. Option values are
    ''' compared with the text "True", so any other value, or an option that is not passed at all
    ''' and stays empty, counts as off.
    ''' </summary>
    Private Sub EigenschaftenAusTabelle(ByVal ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ActivatedDoc(lstNestSw)
        ' Drawings are turned away here, before CommandInProgress is set, so this exit needs no
        ' reset.
        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nicht für SLDDRW !!!")
            Exit Sub
        End If


        Dim mdlKonfAll As String = ""
        Dim mdlKonfderived As String = ""
        Dim mdlKonfparamet As String = ""
        Dim mdlKonfStand As String = ""
        Dim mdlSmBendState As String = ""
        Dim mdlKonfNames As String = ""
        Dim TblCustomProperty As String = ""
        Dim TblCustomProperty2 As String = ""
        Dim TblEigLoeschen As String = ""

        Try

            ' CommandInProgress stays True for the whole batch of API calls. It is set back to
            ' False at the normal end, in the unknown-type branch and in the Catch.
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True

            ' Unknown option names are ignored. If a name occurs more than once, the later entry
            ' wins.
            For i1 As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i1) = "Konfiguration-Alle" Then mdlKonfAll = ArrEnumWert(i1)
                If ArrEnumName(i1) = "Konfiguration-abgeleitete" Then mdlKonfderived = ArrEnumWert(i1)
                If ArrEnumName(i1) = "Konfiguration-Benutzerdefiniert" Then mdlKonfparamet = ArrEnumWert(i1)
                If ArrEnumName(i1) = "Konfiguration-Standard" Then mdlKonfStand = ArrEnumWert(i1)
                If ArrEnumName(i1) = "Abgeleitete-StandardSM-FLAT-PATTERN" Then mdlSmBendState = ArrEnumWert(i1)
                If ArrEnumName(i1) = "Konfigurationen" Then mdlKonfNames = ArrEnumWert(i1)
                If ArrEnumName(i1) = "Tabellenname" Then TblCustomProperty = ArrEnumWert(i1)
                If ArrEnumName(i1) = "Werte überschreiben" Then TblCustomProperty2 = ArrEnumWert(i1)
                If ArrEnumName(i1) = "Andere Eigenschaften löschen" Then TblEigLoeschen = ArrEnumWert(i1)
                If ArrEnumName(i1) = "Konfigurationen" Then mdlKonfNames = ArrEnumWert(i1)
            Next

            ' ArrConfNames starts with one empty slot and n at -1, so the first append reuses
            ' index 0. The blocks below append in order; "Konfiguration-Alle" then replaces the
            ' list and "AktKonf" cuts it to the active configuration, so later blocks override
            ' earlier ones.
            Dim ArrConfNames(0) As String
            Dim ArrConfNamesAll() As String = IswModel.GetConfigurationNames
            Dim n As Integer = -1
            Dim mConfigurationName As Configuration
            mConfigurationName = IswModel.GetActiveConfiguration
            Dim ConfActivName As String = mConfigurationName.Name
            Dim ArrConfNamesTst() As String
            Select Case ActDocTyp

                Case 1, 2 'teil, baugruppe
                    ' "0~0" and "AktKonf" are markers, not names. Any other value is read as a
                    ' semicolon-separated list, e.g. "A;B" appends "A" and then "B".
                    If mdlKonfNames <> "0~0" And mdlKonfNames <> "AktKonf" Then
                        ArrConfNamesTst = Split(mdlKonfNames, ";")
                        For i2 As Integer = 0 To ArrConfNamesTst.GetUpperBound(0)
                            n = n + 1
                            ReDim Preserve ArrConfNames(n)
                            ArrConfNames(n) = ArrConfNamesTst(i2)
                        Next
                    End If

                    ' The flat-pattern and "Standard" entries are fixed names and are appended
                    ' without checking that the model has such configurations.
                    If mdlSmBendState = "True" Then 'flat pattern
                        n = n + 1
                        ReDim Preserve ArrConfNames(n)
                        ArrConfNames(n) = "StandardSM-FLAT-PATTERN"
                    End If
                    If mdlKonfStand = "True" Then 'standard
                        n = n + 1
                        ReDim Preserve ArrConfNames(n)
                        ArrConfNames(n) = "Standard"
                    End If

                    ' An empty name makes CustomPropertyManager below return the document-level
                    ' custom properties instead of those of a configuration.
                    If mdlKonfparamet = "True" Then
                        n = n + 1
                        ReDim Preserve ArrConfNames(n)
                        ArrConfNames(n) = ""
                    End If

                    ' Only derived configurations are taken. The flat-pattern configuration is
                    ' skipped here because its own option adds it.
                    If mdlKonfderived = "True" Then
                        For i3 As Integer = 0 To ArrConfNamesAll.GetUpperBound(0)
                            mConfigurationName = IswModel.GetConfigurationByName(ArrConfNamesAll(i3))
                            If mConfigurationName.IsDerived = False Then Continue For
                            If ArrConfNamesAll(i3) = "StandardSM-FLAT-PATTERN" Then Continue For
                            n = n + 1
                            ReDim Preserve ArrConfNames(n)
                            ArrConfNames(n) = ArrConfNamesAll(i3)
                        Next
                    End If

                    ' Replaces everything collected so far with all configuration names of the
                    ' model. The document-level entry is appended again because the replacement
                    ' dropped it.
                    If mdlKonfAll = "True" Then
                        ArrConfNames = ArrConfNamesAll

                        If mdlKonfparamet = "True" Then
                            n = ArrConfNames.GetUpperBound(0) + 1
                            ReDim Preserve ArrConfNames(n)
                            ArrConfNames(n) = ""
                        End If
                    End If

                    ' ReDim Preserve to one slot keeps a single entry, which is overwritten with
                    ' the name captured before the Select. This option therefore overrides all the
                    ' others.
                    If mdlKonfNames = "AktKonf" Then 'aktive Konfiguration
                        ReDim Preserve ArrConfNames(0)
                        ArrConfNames(0) = ConfActivName
                    End If

                Case 3 'zeichnung

                    ReDim Preserve ArrConfNamesAll(0)
                    ArrConfNamesAll(0) = ""

                ' Any type other than part or assembly ends here. CommandInProgress was already
                ' set, so it is reset before leaving.
                Case Else
                    MessageBox.Show("Dokument Typ unbekant !!!")
                    If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                    Exit Sub

            End Select


        Dim mDocSM As Double = 0
        Dim strTXtbasis As String = "-x-"
        Dim val As String = "-x-"
        Dim valResolved As String = "-x-"

        If ActDocTyp = swDocumentTypes_e.swDocPART Then
            Dim SMfirstFeat As IFeature
            Dim SMsubFeat As IFeature
            SMfirstFeat = IswModel.FirstFeature
            Do Until IsNothing(SMfirstFeat)
                If SMfirstFeat.GetTypeName2 = "SMBaseFlange" And mDocSM = 0 Then
                    strTXtbasis = "LT"
                    Dim namefirstF As String = SMfirstFeat.Name

                    Dim BasisDocSM As IBaseFlangeFeatureData
                    BasisDocSM = SMfirstFeat.IGetDefinition
                    mDocSM = BasisDocSM.Thickness
                    Dim MicroUnits As Long = mDocSM * 1000000
                    mDocSM = MicroUnits / 1000000
                End If

                If SMfirstFeat.GetTypeName2 = "SMBaseFlange" Or SMfirstFeat.GetTypeName2 = "EdgeFlange" Or SMfirstFeat.GetTypeName2 = "FlattenBends" Or SMfirstFeat.GetTypeName2 = "ProcessBends" Then
                    SMsubFeat = SMfirstFeat.GetFirstSubFeature
                    Do Until IsNothing(SMsubFeat)
                        If SMsubFeat.GetTypeName2 = "SketchBend" Or SMsubFeat.GetTypeName2 = "OneBend" Then
                            strTXtbasis = "LKT"
                        End If

                        SMsubFeat = SMsubFeat.GetNextSubFeature
                    Loop
                End If
                SMfirstFeat = SMfirstFeat.GetNextFeature
            Loop
            End If


            '===============================================
            Dim ArEigNam_0(0) As String
            Dim ArEigWer_0(0) As String
            Dim ArEigSeT_0(0) As String
            Dim arrEigTbl(9) As String


            ' Only the table whose name matches TblCustomProperty fills arrEigTbl. For any other
            ' name all ten entries stay Nothing, Split yields a single empty element, and the
            ' parsing loop skips them.
            Select Case TblCustomProperty
                Case "Tabelle A"
                    arrEigTbl(0) = Settings.EigTblA_0
                    arrEigTbl(1) = Settings.EigTblA_1
                    arrEigTbl(2) = Settings.EigTblA_2
                    arrEigTbl(3) = Settings.EigTblA_3
                    arrEigTbl(4) = Settings.EigTblA_4
                    arrEigTbl(5) = Settings.EigTblA_5
                    arrEigTbl(6) = Settings.EigTblA_6
                    arrEigTbl(7) = Settings.EigTblA_7
                    arrEigTbl(8) = Settings.EigTblA_8
                    arrEigTbl(9) = Settings.EigTblA_9

            End Select


            Select Case TblCustomProperty
                Case "Tabelle B"
                    arrEigTbl(0) = Settings.EigTblB_0
                    arrEigTbl(1) = Settings.EigTblB_1
                    arrEigTbl(2) = Settings.EigTblB_2
                    arrEigTbl(3) = Settings.EigTblB_3
                    arrEigTbl(4) = Settings.EigTblB_4
                    arrEigTbl(5) = Settings.EigTblB_5
                    arrEigTbl(6) = Settings.EigTblB_6
                    arrEigTbl(7) = Settings.EigTblB_7
                    arrEigTbl(8) = Settings.EigTblB_8
                    arrEigTbl(9) = Settings.EigTblB_9
            End Select


            Select Case TblCustomProperty
                Case "Tabelle C"
                    arrEigTbl(0) = Settings.EigTblC_0
                    arrEigTbl(1) = Settings.EigTblC_1
                    arrEigTbl(2) = Settings.EigTblC_2
                    arrEigTbl(3) = Settings.EigTblC_3
                    arrEigTbl(4) = Settings.EigTblC_4
                    arrEigTbl(5) = Settings.EigTblC_5
                    arrEigTbl(6) = Settings.EigTblC_6
                    arrEigTbl(7) = Settings.EigTblC_7
                    arrEigTbl(8) = Settings.EigTblC_8
                    arrEigTbl(9) = Settings.EigTblC_9
            End Select
            Dim g As Integer = -1
            Dim ArrTemp() As String
            For h As Integer = 0 To 9
                ' Each entry must split on "÷" into exactly three non-empty parts: the property
                ' name, the type passed to Add3, and the value. "a÷b÷c" is accepted, while "a÷b"
                ' or "a÷÷c" is skipped.
                ArrTemp = Split(arrEigTbl(h), "÷")
                If ArrTemp.GetUpperBound(0) <> 2 Then Continue For
                If ArrTemp(0) = "" Or ArrTemp(1) = "" Or ArrTemp(2) = "" Then Continue For
                ' g counts only accepted entries, so the three arrays stay index-aligned with no
                ' gaps for rejected ones.
                g = g + 1
                ReDim Preserve ArEigNam_0(g)
                ReDim Preserve ArEigWer_0(g)
                ReDim Preserve ArEigSeT_0(g)
                ArEigNam_0(g) = ArrTemp(0)
                ArEigWer_0(g) = ArrTemp(1)
                ArEigSeT_0(g) = ArrTemp(2)
            Next

            ' schmelzen erste noch mal lesen alle eigenschaften  an index
            Dim mAllNam(0) As String
            Dim intRes As Long
        For i2 As Integer = 0 To ArrConfNames.GetUpperBound(0)
            Dim logCustom As Boolean
            Dim namCustom As String
            Dim valCustom As String
            Dim valCustomR As String
            ' mAllNam is shared across configurations and never cleared. nch is reset to -1 on
            ' each pass, so only indices 0 to nch hold names of the current configuration.
            Dim nch As Long = -1
            Dim strX As Boolean
            ' The configuration is shown and rebuilt before its properties are touched. The log
            ' line records whether ShowConfiguration2 succeeded next to the name.
            strX = IswModel.ShowConfiguration2(ArrConfNames(i2))

            IswModel.EditRebuild3()
            lstNestSw.Items.Add("------------------------------------------------------------- " & strX & "         " & ArrConfNames(i2))
            Dim custPropMgrX As ICustomPropertyManager
            ' Every read, delete and add below goes through this manager, so it affects only the
            ' properties of ArrConfNames(i2).
            custPropMgrX = IswModel.Extension.CustomPropertyManager(ArrConfNames(i2))

            ' alle vorhandenen Eigenschaften an index   ab hier :::::::::::::::::::::::::::::::::::::::::::::
            Dim AllNames As Object = custPropMgrX.GetNames

            ' When GetNames returns Nothing, nch stays -1. That value later decides that every
            ' table property is written for this configuration.
            If Not IsNothing(AllNames) Then
                For i3 As Integer = LBound(AllNames) To UBound(AllNames)
                    nch = nch + 1
                    ReDim Preserve mAllNam(nch)
                    mAllNam(nch) = AllNames(i3)

                    namCustom = AllNames(i3)
                    Dim typ As Integer = custPropMgrX.GetType2(namCustom)

                    valCustom = ""
                    valCustomR = ""

                    custPropMgrX.Get2(namCustom, valCustom, valCustomR)

                Next i3
            End If

            ' alle Eigenschaften löschen, die nicht in der Tabelle stehen
            If TblEigLoeschen = "True" Then
                ' Each existing name is compared with every table name, and names not found are
                ' deleted with Delete2. After the additions below, the configuration holds only
                ' table properties.
                For i4 As Integer = 0 To nch
                    logCustom = False
                    For i3 As Integer = 0 To ArEigNam_0.GetUpperBound(0)
                        If ArEigNam_0(i3) = mAllNam(i4) Then logCustom = True
                    Next

                    If logCustom = False Then
                        custPropMgrX.Delete2(mAllNam(i4))
                    End If
                Next
            End If


            ' Each table row is handled on its own. The overwrite option, or a configuration
            ' without any properties, writes every row; otherwise a row is written only if its
            ' name does not exist yet.
            For i4 As Integer = 0 To ArEigNam_0.GetUpperBound(0)
                lstNestSw.Items.Add("-----------------------" & i4)
                val = Nothing

                '              nur  vorhandene Eigenschaften überschreiben oder einfügen, dann weiter                        
            If TblCustomProperty2 = "True" Or nch < 0 Then
                ' The value comes from the third part of the table entry.
                val = ArEigSeT_0(i4)
                If Strings.Left(ArEigSeT_0(i4), 3) = "SW-" Then
                    val = """" & ArEigSeT_0(i4) & "@" & ArrConfNames(i2) & "@" & ActDocNameExt & """"
                End If
                ' DeleteAndAdd replaces an existing property of this name. Any non-zero
                ' result is logged together with the value.
                intRes = custPropMgrX.Add3(ArEigNam_0(i4), ArEigWer_0(i4), val, CInt(swCustomPropertyAddOption_e.swCustomPropertyDeleteAndAdd))

                If intRes <> 0 Then
                    lstNestSw.Items.Add("intRes  = " & intRes & "         " & val)
                End If

                valCustomR = ""

                ' Get2 reads the stored value back into valCustom for the log; the following
                ' configurations keep the table text.
                custPropMgrX.Get2(ArEigNam_0(i4), valCustom, valCustomR)
                lstNestSw.Items.Add("Name: " & ArEigNam_0(i4) & "    Value: " & valCustom & "    Resolved value: " & valCustomR)
            Else
                logCustom = False
                    ' Only indices up to nch are searched, so leftover names from earlier
                    ' configurations in mAllNam cannot match.
                    For i3 As Integer = 0 To nch

                        If ArEigNam_0(i4) = mAllNam(i3) Then
                            logCustom = True

                End If
                Next

                ' Existing properties are left untouched in this branch, so a value already set in
                ' the configuration survives.
                If logCustom = False Then ' nur wenn kein Wert im Tabelle vor handen ist, dan dürfen alle Tabelleneigenschaft überschrieben oder hinzugefügt werden
                    custPropMgrX.Get4(ArEigNam_0(i4), False, val, valResolved)

                    val = ArEigSeT_0(i4)
                    ' Same link conversion as in the overwrite branch, using the current
                    ' configuration name.
                    If Strings.Left(ArEigSeT_0(i4), 3) = "SW-" Then
                        val = """" & ArEigSeT_0(i4) & "@" & ArrConfNames(i2) & "@" & ActDocNameExt & """"
                    End If

                    ' Written with DeleteAndAdd like in the overwrite branch, and a non-zero
                    ' result is logged the same way.
                    intRes = custPropMgrX.Add3(ArEigNam_0(i4), ArEigWer_0(i4), val, CInt(swCustomPropertyAddOption_e.swCustomPropertyDeleteAndAdd))

                    If intRes <> 0 Then
                        lstNestSw.Items.Add("intRes  = " & intRes & "         " & val)
                    End If

                    valCustomR = ""
                    custPropMgrX.Get2(ArEigNam_0(i4), valCustom, valCustomR)
                    lstNestSw.Items.Add("Name: " & ArEigNam_0(i4) & "    Value: " & valCustom & "    Resolved value: " & valCustomR)
                End If
            End If

            Next
        Next


            ' Switching back to the configuration that was active at the start, then rebuilding,
            ' leaves the model showing what the user had before the run.
            IswModel.ShowConfiguration2(ConfActivName)
        IswModel.EditRebuild3()

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            Exit Sub
        Catch ex As Exception
            ' An exception ends the whole run, so no configuration after the failing one is
            ' processed. CommandInProgress is cleared and the message is logged.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("EigenschaftenAusTabelle: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub



End Class
End Namespace
