Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the feature tree from FirstFeature through GetNextFeature, marks each cut-list folder
    ''' that holds at least one body as excluded from the cut list, logs it in lstNestSw, and
    ''' rebuilds once at the end.
    ''' </summary>
    Private Sub ExcludeFromCutListe(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)


        ' Runs before the Try, so an exception from ActivatedDoc is not caught by this method's
        ' handler.
        ActivatedDoc(lstNestSw)
        Try
            ' Every way out below resets the cursor to Default: the type check, the empty tree,
            ' the normal end and the Catch.
            Me.Cursor = Cursors.WaitCursor

            ' Only document type 1 is handled, and ActDocTyp is read as ActivatedDoc left it.
            If ActDocTyp <> swDocumentTypes_e.swDocPART Then
                MessageBox.Show("Nur für SLDPRT !!!")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Dim CutLstFolder As BodyFolder
            Dim CutListe As IFeature

            Dim anzahlBody As Integer

            ' A model with no features leaves at once, without a rebuild.
            CutListe = IswModel.FirstFeature()
            If CutListe Is Nothing Then
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            Do While Not CutListe Is Nothing
                ' Only features whose type name is exactly "CutListFolder" are changed; all others
                ' are simply passed at the end of the loop.
                If CutListe.GetTypeName2 = "CutListFolder" Then
                    ' The folder object is fetched only to count its bodies; the exclusion itself
                    ' is set on the feature.
                    CutLstFolder = CutListe.GetSpecificFeature2
                    anzahlBody = CutLstFolder.GetBodyCount

                    ' A cut-list folder without bodies is skipped; the run goes on with the next
                    ' feature.
                    If anzahlBody < 1 Then
                        ' Continue Do jumps past the advance at the loop end, so the step must
                        ' happen here, or the loop would test the same folder forever.
                        CutListe = CutListe.GetNextFeature
                        Continue Do
                    End If

                    lstNestSw.Items.Add("Feature name: " & CutListe.Name)
                    lstNestSw.Items.Add("  Feature type: " & CutListe.GetTypeName2)
                    lstNestSw.Items.Add("  ")
                    ' Selecting the last item scrolls the list so the newest entry stays visible.
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                    CutListe.ExcludeFromCutList = True

                End If

                CutListe = CutListe.GetNextFeature
            Loop
            ' One rebuild after all folders are flagged, not one per folder.
            IswModel.EditRebuild3()

            Me.Cursor = Cursors.Default
        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' Errors are written to lstNestSw rather than shown in a message box, and the cursor
            ' is reset before that.
            lstNestSw.Items.Add("BlattAnsichtStueckliste: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reads the settings by name, collects the target configuration names for the document type,
    ''' then writes one custom property per collected name through EigAdd3 and logs each returned
    ''' value.
    ''' </summary>
    Private Sub Eigenschaften(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        ' Each setting defaults to "", not "0~0", so a setting missing from ArrEnumName counts as
        ' set. A missing Wert1, for example, still adds "\"@config@docname\"".
        Dim EigAllKonfig As String = ""
        Dim EigAlleAbgeleiteteKonfig As String = ""
        Dim EigBenutzerdefinierteKonfig As String = ""
        Dim EigStandardKonfig As String = ""
        Dim EigFalPatternKonfig As String = ""
        Dim Konfigurationen As String = ""

        Dim EigName As String = ""
        Dim EigTyp As String = ""

        Dim Text1 As String = ""
        Dim Wert1 As String = ""
        Dim Text2 As String = ""
        Dim Wert2 As String = ""
        Dim Text3 As String = ""
        Dim Wert3 As String = ""
        Dim Text4 As String = ""
        Dim Wert4 As String = ""


        Try

            ' A name listed twice keeps its last value. ArrEnumWert needs at least as many entries
            ' as ArrEnumName.
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Konfiguration-Alle" Then EigAllKonfig = ArrEnumWert(i)
                If ArrEnumName(i) = "Konfiguration-abgeleitete" Then EigAlleAbgeleiteteKonfig = ArrEnumWert(i)
                If ArrEnumName(i) = "Konfiguration-Benutzerdefiniert" Then EigBenutzerdefinierteKonfig = ArrEnumWert(i)
                If ArrEnumName(i) = "Konfiguration-Standard" Then EigStandardKonfig = ArrEnumWert(i)
                If ArrEnumName(i) = "Abgeleitete-StandardSM-FLAT-PATTERN" Then EigFalPatternKonfig = ArrEnumWert(i)
                If ArrEnumName(i) = "Konfigurationen" Then Konfigurationen = ArrEnumWert(i)

                If ArrEnumName(i) = "Eigenschaften Name" Then EigName = ArrEnumWert(i)
                If ArrEnumName(i) = "DataTyp" Then EigTyp = ArrEnumWert(i)

                If ArrEnumName(i) = "Text1" Then Text1 = ArrEnumWert(i)
                If ArrEnumName(i) = "Wert1" Then Wert1 = ArrEnumWert(i)
                If ArrEnumName(i) = "Text2" Then Text2 = ArrEnumWert(i)
                If ArrEnumName(i) = "Wert2" Then Wert2 = ArrEnumWert(i)
                If ArrEnumName(i) = "Text3" Then Text3 = ArrEnumWert(i)
                If ArrEnumName(i) = "Wert3" Then Wert3 = ArrEnumWert(i)
                If ArrEnumName(i) = "Text4" Then Text4 = ArrEnumWert(i)
                If ArrEnumName(i) = "Wert4" Then Wert4 = ArrEnumWert(i)
            Next

            ' The list starts with one empty entry and ConfArrIndex at -1, so the first name added
            ' overwrites index 0.
            Dim ActConfigs(0) As String
            ' Read once here; the derived-configuration loop, the "All" flag and the drawing case
            ' all use this list.
            Dim AllConfigs() As String = IswModel.GetConfigurationNames
            Dim ConfArrIndex As Integer = -1
            ' In swDocumentTypes_e, 1 is a part, 2 an assembly and 3 a drawing.
            Select Case ActDocTyp
                Case 1, 2
                    '------------------------------
                    If Konfigurationen <> "0~0" And Konfigurationen <> "AktKonf" Then
                        ' For example, "A;B" becomes "A" at index 0 and "B" at index 1. An empty
                        ' value splits into one empty name.
                        Dim tempSplitKonfig() As String = Split(Konfigurationen, ";")
                        For ij As Integer = 0 To tempSplitKonfig.GetUpperBound(0)
                            ConfArrIndex = ConfArrIndex + 1
                            ' ReDim Preserve grows the list by one and keeps the names already
                            ' collected.
                            ReDim Preserve ActConfigs(ConfArrIndex)
                            ActConfigs(ConfArrIndex) = tempSplitKonfig(ij)
                        Next
                    End If

                    '------------------------------
                    If EigFalPatternKonfig = "True" Then
                        ConfArrIndex = ConfArrIndex + 1
                        ReDim Preserve ActConfigs(ConfArrIndex)
                        ActConfigs(ConfArrIndex) = "StandardSM-FLAT-PATTERN"
                    End If
                    '------------------------------
                    If EigStandardKonfig = "True" Then
                        ConfArrIndex = ConfArrIndex + 1
                        ReDim Preserve ActConfigs(ConfArrIndex)
                        ActConfigs(ConfArrIndex) = "Standard"
                    End If
                    '------------------------------
                    If EigBenutzerdefinierteKonfig = "True" Then
                        ConfArrIndex = ConfArrIndex + 1
                        ReDim Preserve ActConfigs(ConfArrIndex)
                        ' Adds an empty configuration name to the list.
                        ActConfigs(ConfArrIndex) = ""
                    End If
                    '------------------------------
                    If EigAlleAbgeleiteteKonfig = "True" Then
                        Dim tempConfig As Configuration
                        For i As Integer = 0 To AllConfigs.GetUpperBound(0)
                            ' Each name is looked up again to test IsDerived, so only
                            ' configurations reported as derived are added.
                            tempConfig = IswModel.GetConfigurationByName(AllConfigs(i))
                            If tempConfig.IsDerived = True Then
                                ' The flat-pattern configuration is skipped here, so only its own
                                ' flag adds it.
                                If AllConfigs(i) <> "StandardSM-FLAT-PATTERN" Then
                                    ConfArrIndex = ConfArrIndex + 1
                                    ReDim Preserve ActConfigs(ConfArrIndex)
                                    ActConfigs(ConfArrIndex) = AllConfigs(i)
                                End If
                            End If
                        Next
                    End If

                    ' "All" replaces every name collected above instead of adding to them.
                    If EigAllKonfig = "True" Then ActConfigs = AllConfigs
                    ' Runs last, so the active configuration alone is written, whatever was picked
                    ' before.
                    If Konfigurationen = "AktKonf" Then
                        Dim tempConfig As Configuration
                        tempConfig = IswModel.GetActiveConfiguration
                        ' Shrinks the list to one entry and keeps index 0, which the next line
                        ' then overwrites.
                        ReDim Preserve ActConfigs(0)
                        ActConfigs(0) = tempConfig.Name
                    End If

                Case 3
                    ' This changes AllConfigs only. ActConfigs stays as its single empty entry, so
                    ' exactly one pass runs.
                    ReDim Preserve AllConfigs(0)
                    AllConfigs(0) = ""
                ' Any other document type stops the method before a property is written.
                Case Else
                    MessageBox.Show("Dokument Typ unbekant !!!")
                    Exit Sub
            End Select


            ' "0~0" marks an unset field, so without a property name nothing is written.
            If EigName = "0~0" Then
                lstNestSw.Items.Add(":::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::Eigenschaftenname darf nicht '0~0' sein  ::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            Else


                ' One property write per collected name. With all flags off and Konfigurationen
                ' "0~0", the list still holds its single empty entry, so one pass runs with an
                ' empty configuration name.
                For i10 As Integer = 0 To ActConfigs.GetUpperBound(0)
                    ' Declared inside the loop, so each configuration starts from an empty value
                    ' and values never pile up across passes.
                    Dim EigWert As String = ""

                    If Text1 <> "0~0" Then EigWert = Text1
                    If Wert1 <> "0~0" Then
                        EigWert = EigWert & """" & Wert1 & "@" & ActConfigs(i10) & "@" & ActDocNameExt & """"
                    End If
                    If Text2 <> "0~0" Then EigWert = EigWert & Text2
                    If Wert2 <> "0~0" Then
                        EigWert = EigWert & """" & Wert2 & "@" & ActConfigs(i10) & "@" & ActDocNameExt & """"
                    End If
                    If Text3 <> "0~0" Then EigWert = EigWert & Text3
                    If Wert3 <> "0~0" Then
                        EigWert = EigWert & """" & Wert3 & "@" & ActConfigs(i10) & "@" & ActDocNameExt & """"
                    End If
                    If Text4 <> "0~0" Then EigWert = EigWert & Text4
                    If Wert4 <> "0~0" Then
                        EigWert = EigWert & """" & Wert4 & "@" & ActConfigs(i10) & "@" & ActDocNameExt & """"
                    End If

                    lstNestSw.Items.Add("Konfiguration zu aktualisieren: " & ActConfigs(i10))
                    ' CInt throws when EigTyp is not numeric, for example when it is left empty.
                    ' The Catch then stops the loop, and the remaining configurations are not
                    ' written.
                    lstNestSw.Items.Add("NeueWert: " & EigAdd3(EigName, CInt(EigTyp), EigWert, 0, ActConfigs(i10)))
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Next
            End If

        Catch ex As Exception
            ' A failure part-way leaves the configurations already written changed, and the
            ' message is logged in lstNestSw.
            lstNestSw.Items.Add("BlattAnsichtStueckliste: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub


End Class
End Namespace
