' Builds up to three display states in the active SolidWorks assembly, so that standard or
' fastener parts and sub-assemblies can be shown or hidden per state. Settings arrive as parallel
' name and value arrays that are matched by fixed German keys, and a state value of "0~0" switches
' that state off. After calling ActivatedDoc, the method works on IswModel: it removes old states,
' sorts the top-level unsuppressed components into standard parts, patterned standard parts and
' sub-assemblies, fills states 1 to 3, and applies the chosen active state. A part document only
' has its states reset to one state, and all progress and errors are written to lstNestSw.
Imports System.Runtime.InteropServices
Imports System.IO.Directory
Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst


Imports SolidWorks.Interop.swcommands
Imports System.Math
Imports System.IO.File

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ArrEnumName and ArrEnumWert are read as parallel arrays with the same index, so name i
    ''' belongs to value i. Each key is compared in full, and a key that is missing leaves its
    ''' variable at its start value. For example, a missing "IsFastener" key leaves bolIsPartNT
    ''' False, so no custom property is read.
    ''' </summary>
    Private Sub AnzeigestatusNormteile(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        Dim StartZeit As Date = Now
        Dim boolstatus As Boolean
        Dim varChild As Object
        Dim i As Integer
        Dim k As Integer
        Dim J As Integer
        Dim RootComp As Component2
        Dim strName As String
        Dim PartConfigs As Configuration
        Dim swComp As Component2
        Dim modeldoc As IModelDoc2
        Dim swCustPropMngr As CustomPropertyManager
        Dim arrStr() As String
        Dim arrStrAnOhneNt() As String
        Dim arrStrAn1() As String
        Dim arrStrAnBg() As String
        Dim iArray As Integer
        Dim arrAllComp() As String
        Dim ag As Integer
        Dim ai As Integer
        Dim ah As Integer
        Dim af As Integer
        Dim z As Integer
        Dim strKompFastener As String
        Dim strpropwertFastene As String
        Dim bolInx As Boolean
        Dim lngVal As Integer
        Dim RetAnzeiStatus As Object
        Dim DefaultConfig As Object
        Dim countRetAnzei As Integer
        Dim DispStateGefunden As Boolean
        Dim bolIsKompFastener As Boolean

        ' ToolboxPartType is 0 when the component's model is not loaded, and then only the
        ' IsFastener property check below can mark the component as a standard part.
        Dim IntToolboxPartType As Integer ' Eigenschaften 2 = normteil | 1 = ein normteil aus ordner toolbox von sw
        Dim ComponentPattern As Boolean
        Dim bolIsPartNT As Boolean
        Dim strAnzeigestatusAktivTmp As String = ""

        Dim strDispState1Tmp As String = ""
        Dim strDispState2Tmp As String = ""
        Dim strDispState3Tmp As String = ""

        Dim bolAnzeigestatus1_vorhanden As Boolean
        Dim bolAnzeigestatus2_vorhanden As Boolean
        Dim bolAnzeigestatus3_vorhanden As Boolean
        Dim strUnterbaugruppeTmp As String = ""
        Dim strIsFastenerTmp As String = ""
        Dim strAndereAnzeigestatusTmp As String = ""

        ' ActivatedDoc is called before ActDocTyp and IswModel are read. Drawings are rejected at
        ' this point, before any display state is touched.
        Call ActivatedDoc(lstNestSw)
        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nicht für SLDDRW !!!")
            Exit Sub
        End If
        ' Each state counts as present until its value is found to be "0~0".
        bolAnzeigestatus1_vorhanden = True
        bolAnzeigestatus2_vorhanden = True
        bolAnzeigestatus3_vorhanden = True
        '---------------------------------------------------------------
        For iArray = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(iArray) = "Andere Anzeigestatus löschen" Then
                strAndereAnzeigestatusTmp = ArrEnumWert(iArray)
            End If
            If ArrEnumName(iArray) = "Unterbaugruppe bearbeiten" Then
                strUnterbaugruppeTmp = ArrEnumWert(iArray)
            End If
            If ArrEnumName(iArray) = "IsFastener" Then
                strIsFastenerTmp = ArrEnumWert(iArray)
            End If
            '------------------------------------------------------------
            If ArrEnumName(iArray) = "Anzeigestatus 1" Then
                strDispState1Tmp = ArrEnumWert(iArray)
            End If
            If ArrEnumName(iArray) = "Anzeigestatus 2" Then
                strDispState2Tmp = ArrEnumWert(iArray)
            End If
            If ArrEnumName(iArray) = "Anzeigestatus 3" Then
                strDispState3Tmp = ArrEnumWert(iArray)
            End If
            If ArrEnumName(iArray) = "Anzeigestatus Aktiv" Then
                strAnzeigestatusAktivTmp = ArrEnumWert(iArray)
            End If
            '------------------------------------------------------------
        Next iArray
        ' "0~0" is the value that switches a state off; any other value, even an empty one, is
        ' used as a display state name.
        If strDispState1Tmp = "0~0" Then
            bolAnzeigestatus1_vorhanden = False
        End If
        If strDispState2Tmp = "0~0" Then
            bolAnzeigestatus2_vorhanden = False
        End If
        If strDispState3Tmp = "0~0" Then
            bolAnzeigestatus3_vorhanden = False
        End If

        ' Only the exact strings "True" and "False" set the flags. Any other value leaves
        ' boolstatus, bolInx and bolIsPartNT at False. boolstatus carries the "delete other
        ' states" choice into the assembly branch, where it is read before it is reused for call
        ' results.
        If strAndereAnzeigestatusTmp = "True" Then
            boolstatus = True
        End If
        If strAndereAnzeigestatusTmp = "False" Then
            boolstatus = False
        End If
        '---------------------------------------------------------------
        If strUnterbaugruppeTmp = "True" Then
            bolInx = True
        End If
        If strUnterbaugruppeTmp = "False" Then
            bolInx = False
        End If

        ' When bolIsPartNT is set, a component's own "IsFastener" custom property can mark it as a
        ' standard part even if it does not come from the Toolbox.
        If strIsFastenerTmp = "True" Then
            bolIsPartNT = True
        End If
        If strIsFastenerTmp = "False" Then
            bolIsPartNT = False
        End If


        '---------------------------------------------------------------------------
        If bolAnzeigestatus1_vorhanden = False _
        And bolAnzeigestatus2_vorhanden = False _
        And bolAnzeigestatus3_vorhanden = False Then
            ' At least one state must be enabled. Otherwise there would be nothing to build, so
            ' the method stops here before any state is deleted.
            MessageBox.Show("***Alle Anzeigestatus sind im Status Nichts zu machen!!! ***")
            Exit Sub
        End If
        '---------------------------------------------------------------------------

        If strAnzeigestatusAktivTmp = "1" Then
            ' "Anzeigestatus Aktiv" holds a digit from 1 to 3 that is turned into that state's
            ' name here. Example: "2" with state 2 named "Ohne Muster" becomes "Ohne Muster". Any
            ' other value is kept unchanged and later applied directly as a state name.
            strAnzeigestatusAktivTmp = strDispState1Tmp
        End If
        If strAnzeigestatusAktivTmp = "2" Then
            strAnzeigestatusAktivTmp = strDispState2Tmp
        End If
        If strAnzeigestatusAktivTmp = "3" Then
            strAnzeigestatusAktivTmp = strDispState3Tmp
        End If

        '------------------------------------------------------------------------
        PartConfigs = IswModel.GetActiveConfiguration

        ' varChild holds only the direct children of the root component, so parts inside
        ' sub-assemblies are never sorted below. For a part document there is no root component,
        ' and varChild stays empty.
        RootComp = PartConfigs.GetRootComponent3(True)
        If Not RootComp Is Nothing Then varChild = RootComp.GetChildren
        strName = PartConfigs.Name
        Try
            ' GetType is compared with the part and assembly document type codes 1 and 2, and each
            ' type has its own branch.
            If IswModel.GetType = "1" Then
                PartConfigs = IswModel.GetActiveConfiguration
                DefaultConfig = PartConfigs.GetDisplayStates
                countRetAnzei = PartConfigs.GetDisplayStatesCount
                lstNestSw.Items.Add("This configuration's display states =" & countRetAnzei)

                ' Every display state of the active part configuration is deleted by name, using
                ' the name list read just before.
                For i = 0 To countRetAnzei - 1
                    boolstatus = PartConfigs.DeleteDisplayState(DefaultConfig(i))
                Next i

                ' The part ends up with one fixed state named "Anzeigestatus1", whatever names
                ' were given in the settings.
                boolstatus = PartConfigs.CreateDisplayState("Anzeigestatus1")


                If boolstatus = False Then
                    lstNestSw.Items.Add(" ***************** Display state name = Anzeigestatus1 ist nicht erstellt!!!!")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                End If

            End If

            If IswModel.GetType = "2" Then
                PartConfigs = IswModel.GetActiveConfiguration
                DefaultConfig = PartConfigs.GetDisplayStates
                countRetAnzei = PartConfigs.GetDisplayStatesCount
                lstNestSw.Items.Add("This configuration's display states =" & countRetAnzei)
                ' With "Andere Anzeigestatus löschen" set to True, every existing state is
                ' deleted. Otherwise only states whose names match an enabled configured state are
                ' deleted, so they can be created again from scratch.
                If boolstatus = True Then
                    For i = 0 To countRetAnzei - 1
                        boolstatus = PartConfigs.DeleteDisplayState(DefaultConfig(i))
                    Next i
                Else
                    For i = 0 To countRetAnzei - 1
                        If DefaultConfig(i) = strDispState1Tmp And bolAnzeigestatus1_vorhanden = True Then

                            boolstatus = PartConfigs.DeleteDisplayState(DefaultConfig(i))
                        End If
                        If DefaultConfig(i) = strDispState2Tmp And bolAnzeigestatus2_vorhanden = True Then
                            boolstatus = PartConfigs.DeleteDisplayState(DefaultConfig(i))
                        End If
                        If DefaultConfig(i) = strDispState3Tmp And bolAnzeigestatus3_vorhanden = True Then
                            boolstatus = PartConfigs.DeleteDisplayState(DefaultConfig(i))
                        End If
                    Next i
                End If

                ' The state list is read again after the rebuild, because the deletions changed
                ' both the names and the count.
                IswModel.EditRebuild3()
                DefaultConfig = PartConfigs.GetDisplayStates
                countRetAnzei = PartConfigs.GetDisplayStatesCount
                lstNestSw.Items.Add("This configuration's display states =" & countRetAnzei)
                If bolAnzeigestatus1_vorhanden = True Then
                    ' DispStateGefunden works in reverse here: it stays True only if no existing
                    ' state has the name for state 1, and only then is state 1 created.
                    DispStateGefunden = True
                    For i = 0 To countRetAnzei - 1
                        If strDispState1Tmp = DefaultConfig(i) Then
                            DispStateGefunden = False
                        End If
                    Next i
                    If bolAnzeigestatus1_vorhanden = True And DispStateGefunden = True Then
                        RetAnzeiStatus = IswModel.GetActiveConfiguration.CreateDisplayState(strDispState1Tmp)
                        If Not RetAnzeiStatus Then
                            lstNestSw.Items.Add(" ***************** Display state name = " & strDispState1Tmp & " ist nicht erstellt!!!!")
                            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                        End If
                    End If
                End If

                ' State 1 is made active before sorting, so the changes to visibility and to
                ' referenced states below are made in state 1.
                RetAnzeiStatus = IswModel.GetActiveConfiguration.ApplyDisplayState(strDispState1Tmp)
                IswModel.EditRebuild3()

                ' ReDim to -1 gives empty arrays, and each counter starts at -1 to match. Each
                ' ReDim Preserve then grows the array by one slot, so a counter equals the upper
                ' bound. A counter still at -1 makes the later "For ... To counter" loops run zero
                ' times.
                ReDim arrStr(-1)
                ReDim arrStrAnOhneNt(-1)
                ReDim arrStrAn1(-1)
                ReDim arrAllComp(-1)
                ReDim arrStrAnBg(-1)
                ag = -1
                ai = -1
                ah = -1
                af = -1
                z = -1

                strKompFastener = "-x-"
                strpropwertFastene = "-x-"

                ' Each unsuppressed child is sorted by its select-by-ID string, which the later
                ' SelectByID2 calls and the ID comparisons use to find it again.
                For i = 0 To UBound(varChild)
                    lstNestSw.Items.Add("------------------" & i & " von " & UBound(varChild))
                    swComp = varChild(i)
                    ' Suppressed components are only logged. They go into no list, so no display
                    ' state shows or hides them.
                    If swComp.IsSuppressed = True Then
                        lstNestSw.Items.Add("Komponent: " & swComp.GetSelectByIDString & "   IsSuppressed !!!")
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    End If


                    If swComp.IsSuppressed = False Then

                        ' arrAllComp gathers every unsuppressed child, and state 1 later shows all
                        ' of them.
                        z = z + 1
                        ReDim Preserve arrAllComp(z)
                        arrAllComp(z) = swComp.GetSelectByIDString

                        ' bolIsKompFastener is reset for each component, so a mark from an earlier
                        ' child does not carry over.
                        modeldoc = swComp.IGetModelDoc
                        bolIsKompFastener = False
                        ' A component whose model is not loaded (lightweight) counts as a plain
                        ' part.
                        If bolIsPartNT = True And Not modeldoc Is Nothing Then
                            swCustPropMngr = modeldoc.Extension.CustomPropertyManager("")

                            ' Get4 reads the file-level property, because the empty configuration
                            ' name is passed, and returns the resolved value in
                            ' strpropwertFastene. Only the resolved value "1" counts as a
                            ' fastener.
                            swCustPropMngr.Get4("IsFastener", False, strKompFastener, strpropwertFastene)

                            lstNestSw.Items.Add("bolIsKompFastener = " & bolIsKompFastener)
                            Try
                                If strpropwertFastene = "1" Then
                                    bolIsKompFastener = True
                                    lstNestSw.Items.Add("bolIsKompFastener = " & bolIsKompFastener)
                                End If
                            Catch ex As Exception
                                lstNestSw.Items.Add("PropWertEv = 1    ------------------------  Fehler")
                            End Try
                        End If

                        IntToolboxPartType = If(modeldoc Is Nothing, 0, modeldoc.Extension.ToolboxPartType)
                        ComponentPattern = swComp.IsPatternInstance
                        lngVal = If(modeldoc Is Nothing, 0, modeldoc.GetType)
                        lstNestSw.Items.Add(swComp.Name2 & " <" & swComp.ReferencedConfiguration & ">  Name for Selection:" & swComp.GetSelectByIDString)
                        lstNestSw.Items.Add("ToolboxPartType = " & IntToolboxPartType)
                        lstNestSw.Items.Add("IsPatternInstance = " & ComponentPattern)

                        ' Toolbox types 1 and 2, or the IsFastener mark, make a component a
                        ' standard part. Such a component always goes into arrStrAnOhneNt and
                        ' arrStr, and into arrStrAn1 as well when it is a pattern instance.
                        If IntToolboxPartType = 1 Or IntToolboxPartType = 2 Or bolIsKompFastener = True Then

                            ah = ah + 1
                            ReDim Preserve arrStrAnOhneNt(ah)
                            arrStrAnOhneNt(ah) = swComp.GetSelectByIDString
                            If ComponentPattern = True Then

                                ai = ai + 1
                                ReDim Preserve arrStrAn1(ai)
                                arrStrAn1(ai) = swComp.GetSelectByIDString
                            End If

                            ag = ag + 1
                            ReDim Preserve arrStr(ag)
                            arrStr(ag) = swComp.GetSelectByIDString
                        Else
                            ' Only components that are not standard parts and whose model is an
                            ' assembly (type 2) are kept as sub-assemblies. A component whose
                            ' model is not loaded has type 0 and goes into no list.
                            If lngVal = 2 Then
                                af = af + 1
                                ReDim Preserve arrStrAnBg(af)
                                arrStrAnBg(af) = swComp.GetSelectByIDString
                            End If

                        End If

                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    End If

                Next

                ' State 1 is applied again and the selection is cleared, so the selection for
                ' state 1 starts empty.
                boolstatus = PartConfigs.ApplyDisplayState(strDispState1Tmp)
                boolstatus = IswModel.EditRebuild3()
                lstNestSw.Items.Add("Display state name: " & strDispState1Tmp)
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                IswModel.ClearSelection2(True)

                ' A state 1 at "0~0" is not filled.
                If bolAnzeigestatus1_vorhanden Then
                ' The last argument True to SelectByID2 adds each component to the selection.
                ' ShowComponent2 then makes all unsuppressed children visible in state 1 in one
                ' call.
                k = 0
                For i = 0 To z
                    k = k + 1
                    boolstatus = IswModel.Extension.SelectByID2(arrAllComp(i), "COMPONENT", 0, 0, 0, True, 0, Nothing, 0)
                    lstNestSw.Items.Add("Selectiert (strAllComp): " & i & " von " & z)
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Next
                IswModel.ShowComponent2()
                IswModel.ClearSelection2(True)

                boolstatus = IswModel.EditRebuild3()


                'Alle  Bauteileanzeigestatus  nicht extra vorhanden
                For i = 0 To UBound(varChild)
                    swComp = varChild(i)

                    ' Each child is compared with every stored sub-assembly ID. For a match, the
                    ' sub-assembly is set to use its own display state with the same name as the
                    ' parent state.
                    For J = 0 To af
                        If swComp.GetSelectByIDString = arrStrAnBg(J) Then

                            ' This assumes the sub-assembly has a display state with this name,
                            ' which holds when the method has already been run on that
                            ' sub-assembly.
                            swComp.ReferencedDisplayState2 = strDispState1Tmp

                            lstNestSw.Items.Add("Selectiert (strAnBg): " & J & " von " & af)
                            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                        End If
                    Next
                Next
                End If

                IswModel.ClearSelection2(True)
                boolstatus = IswModel.EditRebuild3()
                'Ende  Bauteileanzeigestatus  nicht extra vorhanden

                'Anzeigestatus Teil A vorhanden
                If bolAnzeigestatus2_vorhanden = True Then

                    ' State 1 is applied before state 2 is created, so state 2 is created while
                    ' state 1, with everything shown, is the active state.
                    boolstatus = PartConfigs.ApplyDisplayState(strDispState1Tmp)
                    boolstatus = IswModel.EditRebuild3()

                    ' RetAnzeiStatus holds the Boolean result of the call, so "Not RetAnzeiStatus"
                    ' is True when creating the state failed.
                    RetAnzeiStatus = IswModel.GetActiveConfiguration.CreateDisplayState(strDispState2Tmp)
                    If Not RetAnzeiStatus Then
                        lstNestSw.Items.Add(" ******************* Display state name = " & strDispState2Tmp & " ist nicht erstellt!!!!")
                    End If

                    boolstatus = PartConfigs.ApplyDisplayState(strDispState2Tmp)
                    boolstatus = IswModel.EditRebuild3()
                    lstNestSw.Items.Add("Display state name: " & strDispState2Tmp)
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                    IswModel.ClearSelection2(True)
                    k = 0
                    ' In state 2 only the patterned standard parts are hidden. Standard parts that
                    ' are not pattern instances stay visible.
                    For i = 0 To ai
                        k = k + 1
                        boolstatus = IswModel.Extension.SelectByID2(arrStrAn1(i), "COMPONENT", 0, 0, 0, True, 0, Nothing, 0)
                        lstNestSw.Items.Add("Selectiert (strAnOhneNtMuster): " & i & " von " & ai)
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Next

                    IswModel.HideComponent2()
                    IswModel.ClearSelection2(True)
                    boolstatus = IswModel.EditRebuild3()

                    'Alle  Bauteileanzeigestatus  nicht extra vorhanden
                    For i = 0 To UBound(varChild)
                        swComp = varChild(i)

                        ' In state 2 each sub-assembly is pointed at its own state 2, with the
                        ' same matching as for state 1.
                        For J = 0 To af
                            If swComp.GetSelectByIDString = arrStrAnBg(J) Then

                                swComp.ReferencedDisplayState2 = strDispState2Tmp

                                lstNestSw.Items.Add("Selectiert (strAnBg): " & J & " von " & af)
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                            End If
                        Next
                    Next

                    IswModel.ClearSelection2(True)
                    boolstatus = IswModel.EditRebuild3()

                    'Ende Alle  Bauteileanzeigestatus  nicht extra vorhanden

                End If

                'Anzeigestatus Teil B vorhanden
                If bolAnzeigestatus3_vorhanden = True Then

                    ' State 3 also starts from state 1, so it does not inherit the parts hidden in
                    ' state 2.
                    boolstatus = PartConfigs.ApplyDisplayState(strDispState1Tmp)
                    boolstatus = IswModel.EditRebuild3()

                    RetAnzeiStatus = IswModel.GetActiveConfiguration.CreateDisplayState(strDispState3Tmp)
                    If Not RetAnzeiStatus Then
                        lstNestSw.Items.Add(" ************* Display state name = " & strDispState3Tmp & " ist nicht erstellt!!!!")
                    End If
                    boolstatus = PartConfigs.ApplyDisplayState(strDispState3Tmp)
                    boolstatus = IswModel.EditRebuild3()
                    lstNestSw.Items.Add("Display state name: " & strDispState3Tmp)
                    IswModel.ClearSelection2(True)

                    k = 0
                    ' In state 3 every standard part is hidden, whether or not it is patterned, so
                    ' only the other components remain visible.
                    For i = 0 To ah
                        k = k + 1
                        boolstatus = IswModel.Extension.SelectByID2(arrStrAnOhneNt(i), "COMPONENT", 0, 0, 0, True, 0, Nothing, 0)
                        lstNestSw.Items.Add("Selectiert (strAnOhneNt): " & i & " von " & ah)
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Next
                    IswModel.HideComponent2()
                    IswModel.ClearSelection2(True)
                    boolstatus = IswModel.EditRebuild3()

                    'Alle  Bauteileanzeigestatus  nicht extra vorhanden
                    For i = 0 To UBound(varChild)
                        swComp = varChild(i)

                        For J = 0 To af
                            If swComp.GetSelectByIDString = arrStrAnBg(J) Then

                                ' In state 3 each sub-assembly refers to its own state with the
                                ' name of state 3.
                                swComp.ReferencedDisplayState2 = strDispState3Tmp

                                lstNestSw.Items.Add("Selectiert (strAnBg): " & J & " von " & af)
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                            End If
                        Next
                    Next

                    IswModel.ClearSelection2(True)
                    boolstatus = IswModel.EditRebuild3()
                    'Ende Alle  Bauteileanzeigestatus  nicht extra vorhanden
                End If

                lstNestSw.Items.Add("File = " & IswModel.GetPathName)

                ' The chosen active state is applied last, so the assembly is left in that state
                ' after the three states have been filled.
                boolstatus = PartConfigs.ApplyDisplayState(strAnzeigestatusAktivTmp)
                boolstatus = IswModel.EditRebuild3()

            End If
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
        Catch ex As Exception
            ' Any exception from the SolidWorks calls ends the work at that point. States built so
            ' far stay in place, and the error message is only written to the list box.
            lstNestSw.Items.Add("AnzeigestatusNormteile: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
