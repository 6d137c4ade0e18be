' Sets up display states on the active SolidWorks model from name/value settings, and also sets
' one document display preference. AnzeigestatusNormteile reads slot names and flags from parallel
' arrays and turns away drawings. For a part it replaces every display state with one fixed state.
' For an assembly it rebuilds up to three named states from a single scan of the root's direct
' children, which sorts them into standard or fastener parts, the pattern instances among them,
' and subassemblies; each state then shows or hides its group, and subassemblies are pointed at a
' state of the same name. Progress goes to lstNestSw, and swApp.CommandInProgress stays True while
' the model is edited.
#Region "Imports"

Imports System
Imports System.IO

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swdocumentmgr
Imports SolidWorks.Interop.swpublishedconst

Imports System.Windows.Forms
#End Region

Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

#Region "Allgemeine Deklarationen"

#End Region

#Region "Unterprogramme"""


    ''' <summary>
    ''' Settings arrive as parallel arrays, where ArrEnumName(i) is a key and ArrEnumWert(i) is its
    ''' value; ArrEnumbol is not read. ActivatedDoc(lstNestSw) runs first, and the ActDocTyp check
    ''' and every later call on IswModel come after it.
    ''' </summary>
    Private Sub AnzeigestatusNormteile(ByVal ArrEnumName As System.Array,
                               ByVal ArrEnumWert As System.Array,
                               ByVal ArrEnumbol As System.Array)


        Dim intTime As Date
        Dim i As Integer

        intTime = Now

        Call ActivatedDoc(lstNestSw)


        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nicht für SLDDRW !!!")
            Exit Sub
        End If
        ' ActDocTyp = 1	swDocPART = 1
        ' ActDocTyp = 2	swDocASSEMBLY = 2
        ' ActDocTyp = 3	swDocDRAWING = 3

        Dim strLoeschAnzeigestatus As String = ""
        Dim LoeschAnzeigestatusUBg As String = ""
        Dim bolNormErzeugen As String = ""
        Dim strAnzeigestatus1 As String = ""
        Dim strAnzeigestatus2 As String = ""
        Dim strAnzeigestatus3 As String = ""


        Dim bolLoeschAnzeigestatus As Boolean
        Dim bolLoeschAnzeigestatusUBg As Boolean
        Dim TrueAnzAkt As Boolean
        Dim TrueAnz1 As Boolean = True
        Dim TrueAnz2 As Boolean = True
        Dim TrueAnz3 As Boolean = True
        Dim bolFastErzeugenUBg As Boolean
        Dim strAnzeigestatusAktiv As String = ""

        ' Keys must match exactly. A missing key leaves its variable at its initial value, and a
        ' repeated key keeps the last value found. All values are kept as text and compared as
        ' text below.
        For i = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = "Andere Anzeigestatus löschen" Then
                strLoeschAnzeigestatus = ArrEnumWert(i)
            End If

            If ArrEnumName(i) = "Unterbaugruppe bearbeiten" Then
                LoeschAnzeigestatusUBg = ArrEnumWert(i)
            End If

            If ArrEnumName(i) = "IsFastener" Then
                bolNormErzeugen = ArrEnumWert(i)
            End If


            If ArrEnumName(i) = "Anzeigestatus 1" Then
                strAnzeigestatus1 = ArrEnumWert(i)
            End If

            If ArrEnumName(i) = "Anzeigestatus 2" Then
                strAnzeigestatus2 = ArrEnumWert(i)
            End If

            If ArrEnumName(i) = "Anzeigestatus 3" Then
                strAnzeigestatus3 = ArrEnumWert(i)
            End If

            If ArrEnumName(i) = "Anzeigestatus Aktiv" Then
                strAnzeigestatusAktiv = ArrEnumWert(i)
            End If
        Next i

        ' The value "0~0" switches a slot off. For example, slot 2 = "0~0" makes TrueAnz2 False,
        ' so state 2 is not deleted by name, not created and not filled. Any other value leaves
        ' the slot switched on.
        If strAnzeigestatus1 = "0~0" Then TrueAnz1 = False
        If strAnzeigestatus2 = "0~0" Then TrueAnz2 = False
        If strAnzeigestatus3 = "0~0" Then TrueAnz3 = False

        ' Only the exact texts "True" and "False" are recognised; any other value leaves the
        ' Boolean at its default of False.
        If strLoeschAnzeigestatus = "True" Then bolLoeschAnzeigestatus = True
        If strLoeschAnzeigestatus = "False" Then bolLoeschAnzeigestatus = False

        If LoeschAnzeigestatusUBg = "True" Then bolLoeschAnzeigestatusUBg = True
        If LoeschAnzeigestatusUBg = "False" Then bolLoeschAnzeigestatusUBg = False

        If bolNormErzeugen = "True" Then bolFastErzeugenUBg = True
        If bolNormErzeugen = "False" Then bolFastErzeugenUBg = False

        ' With all three slots off there is nothing to build, so the method returns before the
        ' model is touched.
        If TrueAnz1 = False And TrueAnz2 = False And TrueAnz3 = False Then
            MessageBox.Show("***Alle Anzeigestatus sind im Status Nichts zu machen!!! ***")
            Exit Sub
        End If


        ' The active setting may hold a slot number: "2" becomes the name stored in slot 2. Any
        ' other value is used as it stands as a display state name when it is applied at the very
        ' end.
        If strAnzeigestatusAktiv = "1" Then strAnzeigestatusAktiv = strAnzeigestatus1
        If strAnzeigestatusAktiv = "2" Then strAnzeigestatusAktiv = strAnzeigestatus2
        If strAnzeigestatusAktiv = "3" Then strAnzeigestatusAktiv = strAnzeigestatus3

        Dim Baugruppe As Configuration

        Baugruppe = IswModel.GetActiveConfiguration()

        Dim BaugruppeComp As Component2
        ' vComponents holds only the direct children of the root. It is read once, and that same
        ' list is used for every state below. A part has no root component and no children.
        BaugruppeComp = Baugruppe.GetRootComponent3(True)

        Dim vComponents As Object
        If Not BaugruppeComp Is Nothing Then vComponents = BaugruppeComp.GetChildren()

        Dim nConfigName As String
        nConfigName = Baugruppe.Name

        Try
            ' CommandInProgress is set here and cleared both at the end of the normal path and in
            ' the Catch, so an exception does not leave it set.
            If Not swApp.CommandInProgress Then
                swApp.CommandInProgress = True
            End If

            ' The modelDoc2 object can be a part, assembly or drawing           
            If IswModel.GetType() = "1" Then
                Dim nDisplayStateCount As Integer
                Dim nDisplayStateNames As Object

                ' For a part, every display state of the active configuration is deleted and one
                ' state with a fixed name is created; the slot names and flags are not used in
                ' this branch.
                Baugruppe = IswModel.GetActiveConfiguration()

                nDisplayStateNames = Baugruppe.GetDisplayStates()
                nDisplayStateCount = Baugruppe.GetDisplayStatesCount()

                lstNestSw.Items.Add("This configuration's display states =" & nDisplayStateCount)

                For i = 0 To nDisplayStateCount - 1
                    TrueAnzAkt = Baugruppe.DeleteDisplayState(nDisplayStateNames(i))
                Next i

                If Baugruppe.CreateDisplayState("Anzeigestatus1") = False Then
                    lstNestSw.Items.Add(" ***************** Display state name = Anzeigestatus1 ist nicht erstellt!!!!")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                End If
            End If


            ' For an assembly the order is: delete states, make sure slot 1 exists, scan the
            ' children once, fill states 1, 2 and 3, then apply the chosen active state.
            If IswModel.GetType() = "2" Then
                Dim nDisplayStateNames As Object
                Dim nDisplayStateCount As Integer


                Baugruppe = IswModel.GetActiveConfiguration()



                nDisplayStateNames = Baugruppe.GetDisplayStates()
                nDisplayStateCount = Baugruppe.GetDisplayStatesCount()

                lstNestSw.Items.Add("This configuration's display states =" & nDisplayStateCount)

                'Delete display states

                If bolLoeschAnzeigestatus Then
                    ' With the delete flag set, every existing state of the active configuration
                    ' is deleted whatever its name.
                    For i = 0 To nDisplayStateCount - 1
                        TrueAnzAkt = Baugruppe.DeleteDisplayState(nDisplayStateNames(i))
                    Next i

                Else
                    ' Otherwise only states whose names match a switched-on slot are deleted. For
                    ' example, existing states A, X, B with slots A, B, "0~0" lose A and B and
                    ' keep X.
                    For i = 0 To nDisplayStateCount - 1
                        If nDisplayStateNames(i) = strAnzeigestatus1 And TrueAnz1 Then
                            TrueAnzAkt = Baugruppe.DeleteDisplayState(nDisplayStateNames(i))
                        End If
                        If nDisplayStateNames(i) = strAnzeigestatus2 And TrueAnz2 Then
                            TrueAnzAkt = Baugruppe.DeleteDisplayState(nDisplayStateNames(i))
                        End If
                        If nDisplayStateNames(i) = strAnzeigestatus3 And TrueAnz3 Then
                            TrueAnzAkt = Baugruppe.DeleteDisplayState(nDisplayStateNames(i))
                        End If
                    Next i
                End If

                ' The names are read again after the rebuild rather than assumed gone, because the
                ' Boolean results of the deletes are not checked; this fresh list decides whether
                ' slot 1 must be created.
                IswModel.EditRebuild3()

                'Check the results of the delete
                nDisplayStateNames = Baugruppe.GetDisplayStates()
                nDisplayStateCount = Baugruppe.GetDisplayStatesCount()

                lstNestSw.Items.Add("This configuration's display states =" & nDisplayStateCount)


                'Add missing display states

                Dim bolIsZahnr As Boolean = True

                ' bolIsZahnr ends False only when a state with slot 1's name is still present, so
                ' slot 1 is created only when it is missing and switched on.
                For i = 0 To nDisplayStateCount - 1
                    If strAnzeigestatus1 = nDisplayStateNames(i) Then bolIsZahnr = False
                Next i

                If TrueAnz1 And bolIsZahnr Then
                    If Not IswModel.GetActiveConfiguration().CreateDisplayState(strAnzeigestatus1) Then
                        lstNestSw.Items.Add(" ***************** Display state name = " & strAnzeigestatus1 & " ist nicht erstellt!!!!")
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    End If
                End If

                ' Slot 1 is made active here and is applied again after the scan, before its
                ' components are shown.
                TrueAnzAkt = IswModel.GetActiveConfiguration().ApplyDisplayState(strAnzeigestatus1)

                IswModel.EditRebuild3()
                Dim strAllComp() As String = Nothing
                Dim strOhneNt() As String = Nothing
                Dim strAnBg() As String = Nothing
                Dim strOhneNtMuster() As String = Nothing
                Dim strAllCompName() As String = Nothing
                Dim intStOhneNt As Integer = -1
                Dim intstnamensmusOhneNt As Integer = -1
                Dim intStOhneNtMus As Integer = -1
                Dim intstMusBgErst As Integer = -1
                Dim intstAllenamenCheck As Integer = -1
                Dim nnComponent As Component2
                Dim swModeldoc As IModelDoc2
                Dim bolIsKompFastener As Boolean
                Dim IsFastenerValue As String = "-x-"
                Dim IsFastenerResolved As String = "-x-"

                ' One pass over the root's direct children builds the lists that all three states
                ' use; components inside subassemblies are not visited here.
                For i = 0 To UBound(vComponents)
                    'Component abarbeiten
                    lstNestSw.Items.Add("------------------" & i & " von " & UBound(vComponents))
                    nnComponent = vComponents(i)
                    If nnComponent.IsSuppressed() Then
                        lstNestSw.Items.Add("Komponent: " & nnComponent.GetSelectByIDString & "   IsSuppressed !!!")
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Else
                        ' strAllComp is indexed by the child's position, not by a running count.
                        ' With children 0 to 3 and child 2 suppressed, it holds IDs at 0, 1 and 3
                        ' and Nothing at 2, and intStOhneNt ends at 3.
                        intStOhneNt = i

                        ReDim Preserve strAllComp(intStOhneNt)
                        strAllComp(intStOhneNt) = nnComponent.GetSelectByIDString
                        swModeldoc = nnComponent.IGetModelDoc()
                        bolIsKompFastener = False

                        ' A component whose model is not loaded (lightweight) counts as a plain
                        ' part.
                        If bolFastErzeugenUBg And Not swModeldoc Is Nothing Then

                            Dim compCustomPropMgr As ICustomPropertyManager
                            ' The empty configuration name selects the document-level custom
                            ' properties, not a configuration-specific set.
                            compCustomPropMgr = swModeldoc.Extension.CustomPropertyManager("")

                            compCustomPropMgr.Get4("IsFastener", False, IsFastenerValue, IsFastenerResolved)


                            lstNestSw.Items.Add("bolIsKompFastener = " & bolIsKompFastener)
                            Try

                                ' Only the resolved value counts, and only the exact text "1"
                                ' marks the component as a fastener.
                                If IsFastenerResolved = "1" Then
                                    bolIsKompFastener = True
                                    lstNestSw.Items.Add("bolIsKompFastener = " & bolIsKompFastener)
                                End If
                            Catch ex As Exception
                                lstNestSw.Items.Add("PropWertEv = 1    ------------------------  Fehler")
                            End Try

                        End If

                        Dim vPartType As Integer
                        Dim vPartisPat As Boolean
                        Dim docType As Integer

                        ' A child whose model is not loaded gets 0 for both the Toolbox type and
                        ' the document type, so it is treated neither as a standard part nor as a
                        ' subassembly.
                        vPartType = If(swModeldoc Is Nothing, 0, swModeldoc.Extension.ToolboxPartType) ' Normteil= 1, Toolbox = 2, False = 0
                        vPartisPat = nnComponent.IsPatternInstance 'Muster true/False
                        docType = If(swModeldoc Is Nothing, 0, swModeldoc.GetType()) '1 = Bauteil   2 = Baugruppe

                        lstNestSw.Items.Add(nnComponent.Name2 & " <" & nnComponent.ReferencedConfiguration & ">  Name for Selection:" & nnComponent.GetSelectByIDString())
                        lstNestSw.Items.Add("ToolboxPartType = " & vPartType)
                        lstNestSw.Items.Add("IsPatternInstance = " & vPartisPat)

                        ' Toolbox types 1 or 2 and property-marked fasteners go to strOhneNt,
                        ' which state 3 hides. Those that are also pattern instances go to
                        ' strOhneNtMuster as well, which state 2 hides.
                        If vPartType = 1 Or vPartType = 2 Or bolIsKompFastener Then
                            intstnamensmusOhneNt = intstnamensmusOhneNt + 1

                            ReDim Preserve strOhneNt(intstnamensmusOhneNt)
                            strOhneNt(intstnamensmusOhneNt) = nnComponent.GetSelectByIDString

                            If vPartisPat Then
                                intstMusBgErst = intstMusBgErst + 1

                                ReDim Preserve strOhneNtMuster(intstMusBgErst)
                                strOhneNtMuster(intstMusBgErst) = nnComponent.GetSelectByIDString

                            End If

                            intstAllenamenCheck = intstAllenamenCheck + 1
                            ReDim Preserve strAllCompName(intstAllenamenCheck)
                            strAllCompName(intstAllenamenCheck) = nnComponent.GetSelectByIDString

                        Else
                            ' Only children that are not standard parts and are assemblies go to
                            ' strAnBg. These are not shown or hidden; instead their referenced
                            ' display state is set for each slot.
                            If docType = swDocumentTypes_e.swDocASSEMBLY Then
                                intStOhneNtMus = intStOhneNtMus + 1
                                ReDim Preserve strAnBg(intStOhneNtMus)
                                strAnBg(intStOhneNtMus) = nnComponent.GetSelectByIDString ' Ist Baugruppe
                            End If
                        End If
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    End If
                Next


                TrueAnzAkt = Baugruppe.ApplyDisplayState(strAnzeigestatus1)

                TrueAnzAkt = IswModel.EditRebuild3()
                lstNestSw.Items.Add("Display state name: " & strAnzeigestatus1)


                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                IswModel.ClearSelection2(True)
                Dim zaehlerSel As Integer = 0
                ' Every unsuppressed child is added to one selection. The append flag True keeps
                ' the earlier picks, and ShowComponent2 then makes them all visible in state 1.
                ' A slot 1 at "0~0" is not filled.
                If TrueAnz1 Then
                ' intStOhneNt is -1 when every child is suppressed, so this loop does not run and
                ' nothing is selected.
                For i = 0 To intStOhneNt

                    zaehlerSel = zaehlerSel + 1

                    TrueAnzAkt = IswModel.Extension.SelectByID2(strAllComp(i), "COMPONENT", 0, 0, 0, True, 0, Nothing, 0)

                    lstNestSw.Items.Add("Selectiert (strAllComp): " & i & " von " & intStOhneNt)
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                Next i


                IswModel.ShowComponent2()

                IswModel.ClearSelection2(True)
                TrueAnzAkt = IswModel.EditRebuild3

                ' Each child is compared with every subassembly ID, and a match makes that
                ' subassembly use its own state with slot 1's name. With no subassemblies
                ' intStOhneNtMus is -1, so the inner loop is skipped and the empty strAnBg is
                ' never indexed.
                For zaehlerSel = 0 To UBound(vComponents)
                    nnComponent = vComponents(zaehlerSel)

                    For i = 0 To intStOhneNtMus
                        If nnComponent.GetSelectByIDString = strAnBg(i) Then

                            nnComponent.ReferencedDisplayState2 = strAnzeigestatus1
                            lstNestSw.Items.Add("Selectiert (strAnBg): " & i & " von " & intStOhneNtMus)
                            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                        End If
                    Next

                Next
                End If

                IswModel.ClearSelection2(True)
                TrueAnzAkt = IswModel.EditRebuild3


                '*Anzeigestaus2**********************************************************************************************
                If TrueAnz2 Then

                    ' Slot 1 is applied before slot 2 is created, so the new state is created
                    ' while state 1, with all children shown, is active. A failed create is only
                    ' logged and the fill goes on.
                    TrueAnzAkt = Baugruppe.ApplyDisplayState(strAnzeigestatus1)
                    TrueAnzAkt = IswModel.EditRebuild3()

                    If Not IswModel.GetActiveConfiguration().CreateDisplayState(strAnzeigestatus2) Then lstNestSw.Items.Add(" ******************* Display state name = " & strAnzeigestatus2 & " ist nicht erstellt!!!!")

                    TrueAnzAkt = Baugruppe.ApplyDisplayState(strAnzeigestatus2)

                    TrueAnzAkt = IswModel.EditRebuild3
                    lstNestSw.Items.Add("Display state name: " & strAnzeigestatus2)

                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                    IswModel.ClearSelection2(True)
                    zaehlerSel = 0
                    ' Only the pattern instances among the standard parts are selected. With none,
                    ' intstMusBgErst is -1 and HideComponent2 is called with nothing selected.
                    For i = 0 To intstMusBgErst

                        zaehlerSel = zaehlerSel + 1

                        TrueAnzAkt = IswModel.Extension.SelectByID2(strOhneNtMuster(i), "COMPONENT", 0, 0, 0, True, 0, Nothing, 0)

                        lstNestSw.Items.Add("Selectiert (strAnOhneNtMuster): " & i & " von " & intstMusBgErst)
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                    Next i

                    IswModel.HideComponent2()
                    IswModel.ClearSelection2(True)
                    TrueAnzAkt = IswModel.EditRebuild3


                    ' This is the same subassembly pass as for slot 1, now pointing each matching
                    ' subassembly at a state with slot 2's name.
                    For zaehlerSel = 0 To UBound(vComponents)
                        nnComponent = vComponents(zaehlerSel)

                        For i = 0 To intStOhneNtMus
                            If nnComponent.GetSelectByIDString = strAnBg(i) Then

                                nnComponent.ReferencedDisplayState2 = strAnzeigestatus2

                                lstNestSw.Items.Add("Selectiert (strAnBg): " & i & " von " & intStOhneNtMus)
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                            End If
                        Next
                    Next

                    IswModel.ClearSelection2(True)
                    TrueAnzAkt = IswModel.EditRebuild3
                End If

                '*Anzeigestaus3**********************************************************************************************

                If TrueAnz3 Then
                    ' State 3 is also created after applying state 1, not state 2. In state 3
                    ' every standard part and fastener in strOhneNt is hidden, pattern instance or
                    ' not.
                    TrueAnzAkt = Baugruppe.ApplyDisplayState(strAnzeigestatus1)
                    TrueAnzAkt = IswModel.EditRebuild3()
                    If Not IswModel.GetActiveConfiguration().CreateDisplayState(strAnzeigestatus3) Then lstNestSw.Items.Add(" ************* Display state name = " & strAnzeigestatus3 & " ist nicht erstellt!!!!")

                    TrueAnzAkt = Baugruppe.ApplyDisplayState(strAnzeigestatus3)
                    TrueAnzAkt = IswModel.EditRebuild3
                    lstNestSw.Items.Add("Display state name: " & strAnzeigestatus3)


                    IswModel.ClearSelection2(True)
                    zaehlerSel = 0
                    For i = 0 To intstnamensmusOhneNt

                        zaehlerSel = zaehlerSel + 1

                        TrueAnzAkt = IswModel.Extension.SelectByID2(strOhneNt(i), "COMPONENT", 0, 0, 0, True, 0, Nothing, 0)

                        lstNestSw.Items.Add("Selectiert (strAnOhneNt): " & i & " von " & intstnamensmusOhneNt)
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Next i

                    IswModel.HideComponent2()
                    IswModel.ClearSelection2(True)
                    TrueAnzAkt = IswModel.EditRebuild3

                    ' Each subassembly is pointed at a state with slot 3's name, using the same
                    ' matching as for slots 1 and 2.
                    For zaehlerSel = 0 To UBound(vComponents)
                        nnComponent = vComponents(zaehlerSel)

                        For i = 0 To intStOhneNtMus
                            If nnComponent.GetSelectByIDString = strAnBg(i) Then

                                nnComponent.ReferencedDisplayState2 = strAnzeigestatus3

                                lstNestSw.Items.Add("Selectiert (strAnBg): " & i & " von " & intStOhneNtMus)
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                            End If
                        Next
                    Next

                    IswModel.ClearSelection2(True)
                    TrueAnzAkt = IswModel.EditRebuild3
                End If

                lstNestSw.Items.Add("File = " & IswModel.GetPathName)

                ' The state chosen by the active setting is applied last, so the model ends in it;
                ' the result of the apply is not checked.
                TrueAnzAkt = Baugruppe.ApplyDisplayState(strAnzeigestatusAktiv)
                TrueAnzAkt = IswModel.EditRebuild3

            End If

            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If

        Catch ex As Exception
            If swApp.CommandInProgress = True Then
                swApp.CommandInProgress = False
            End If
            ' An exception ends all remaining steps. Deletes and creates done before it stay in
            ' the model, and only the message is logged.
            lstNestSw.Items.Add("AnzeigestatusNormteile: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Reads the single setting "Einblenden Alles" from the same parallel name and value arrays and
    ''' sets one user preference toggle on the active document from it; ArrEnumbol is not read.
    ''' </summary>
    Private Sub DisplayAllTypes(ByVal ArrEnumName As System.Array,
                        ByVal ArrEnumWert As System.Array,
                        ByVal ArrEnumbol As System.Array)

        Dim strEinblendenAlles As String = ""
        Dim bolEinblendenAlles As Boolean
        Dim i As Integer

        Try

            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Einblenden Alles" Then
                    strEinblendenAlles = ArrEnumWert(i)
                End If
            Next i

            ' The toggle is set True only when the value is exactly "False"; "True", any other
            ' text or a missing key leaves it False.
            If strEinblendenAlles = "False" Then
                bolEinblendenAlles = True
            End If

            ' The preference id is held in a Long and passed to SetUserPreferenceToggle on
            ' IswModel, so the setting applies to the active document rather than to swApp.
            Dim swUserPreferenceIntegerValue As Long
            swUserPreferenceIntegerValue = 198 'swDisplayAllTypes

            IswModel.SetUserPreferenceToggle(swUserPreferenceIntegerValue, bolEinblendenAlles)

            IswModel.EditRebuild3()


        Catch ex As Exception
            ' Errors are only logged to lstNestSw and not thrown on to the caller.
            lstNestSw.Items.Add("DisplayAllTypes: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub

#End Region

End Class
End Namespace
