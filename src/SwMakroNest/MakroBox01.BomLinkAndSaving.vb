' The code drives SolidWorks from a Windows form. It links drawing views to a selected bill of
' materials, and it saves a model with its matching drawing under a new path. It also saves a
' selected assembly component with its drawing and carries the component's new title into assembly
' feature names, writes a file through the scripting shell, and reads one SQLite column by row ID.
' The methods share the form's document fields (IswModel, IswDrawing, ActDocPath, ActDocExt,
' ActDocName, ActDocTyp) and overwrite them as they switch between model and drawing, so
' ActivatedDoc is run again after each switch before those fields are read. A drawing is always
' looked for beside its model under the same base name, first as "SLDDRW", then as "slddrw".
Imports SolidWorks.Interop.swconst
Imports System.IO
Imports Devart.Data.SQLite
Imports SolidWorks.Interop.sldworks
Imports System.Runtime.InteropServices
Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

#Region "Makro AnsichtenBereinigen"
    ''' <summary>
    ''' Links every visible drawing view in ArrViews to one selected bill of materials. ArrViews and
    ''' strBlatt are parallel: strBlatt(k) names the sheet that must be active before ArrViews(k)
    ''' can be activated by name. strBomName is expected to hold "-x-" on entry as the "nothing
    ''' found yet" sentinel, and this method never resets it. strBlattAkt names the sheet to return
    ''' to at the end.
    ''' </summary>
    Private Sub AnsichteAnStueckliste(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        ' Ansichten zu Stücklisten  (Achtung Sheet in Drawing und Feature in Model)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        ' IswModel is the active document, here known to be a drawing, so the drawing interface is
        ' taken from the same object.
        IswDrawing = IswModel
        Try
            ' Any missing input ends the run with a log line. CommandInProgress has not been
            ' raised yet, so nothing needs undoing.
            If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
                lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                Exit Sub
            End If
            ' An empty settings array, with upper bound -1, stops the run with a message box.
            If ArrEnumName.GetUpperBound(0) < 0 Then
                MessageBox.Show("Keine Enumeration !!!")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            Dim i As Integer
            Dim strSpeicher As String = ""
            ' The value under "Bereich" is picked from the parallel name/value arrays. If a name
            ' appears twice, the last match wins.
            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Bereich" Then
                    strSpeicher = ArrEnumWert(i)
                End If
            Next
            Dim swSelMgr As ISelectionMgr = IswModel.SelectionManager
            Dim j As Integer
            Dim selType As Long
            IswDrawing = IswModel
            Dim swbomfeature As IBomFeature = Nothing
            Dim swBomTableAnn As IBomTableAnnotation
            ' Selection indices are 1-based. Type 97 is read directly as a BOM feature, and type
            ' 98 as a BOM table annotation whose BomFeature is taken. Either way strBomName
            ' receives the feature's name.
            For j = 1 To swSelMgr.GetSelectedObjectCount2(0)
                selType = swSelMgr.GetSelectedObjectType3(j, -1)
                If selType = 97 Then
                    swbomfeature = swSelMgr.GetSelectedObject(j)
                    strBomName = swbomfeature.Name
                    lstNestSw.Items.Add("BomFeature Selected:   " & strBomName)
                End If
                If selType = 98 Then
                    swBomTableAnn = swSelMgr.GetSelectedObject(j)
                    swbomfeature = swBomTableAnn.BomFeature
                    ' For a table annotation, a name already stored means a second BOM was
                    ' selected, and the run stops. A BOM feature and a table picked together
                    ' therefore count as two when the feature comes first in the selection.
                    If strBomName <> "-x-" Then
                        MessageBox.Show("Mehr als eine Stückliste gewählt!!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    strBomName = swbomfeature.Name
                    lstNestSw.Items.Add(" BomTableAnnotation:   " & strBomName)
                End If
            Next j
            ' An empty strBomName and a remaining sentinel both mean that no BOM was selected.
            If IsNothing(strBomName) Then
                MessageBox.Show("Keine Stückliste gewählt!!!")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            If strBomName = "-x-" Then
                MessageBox.Show("Keine Stückliste gewählt!!!")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' CommandInProgress is raised around the loop of view activations. It is lowered again
            ' on both the normal path and the exception path.
            swApp.CommandInProgress = True
            Dim swView As IView
            Dim blhAktiv As Boolean
            Dim blhSetBom As Boolean
            Dim k As Integer
            ' Example: with two views on sheets "Blatt1" and "Blatt2", each pass first activates
            ' the matching sheet and then the view. A view that cannot be activated is only
            ' logged, and the loop goes on.
            For k = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(k))
                blhAktiv = False
                blhAktiv = IswDrawing.ActivateView(ArrViews(k).GetName2)
                If blhAktiv Then
                    swView = IswDrawing.ActiveDrawingView
                    If swView.GetVisible Then
                        ' Hidden views are skipped. SetKeepLinkedToBOM returns whether the link
                        ' took, and the log shows that result beside the expected True.
                        blhSetBom = swView.SetKeepLinkedToBOM(True, strBomName)
                        lstNestSw.Items.Add(swView.Name & " verbinden mit:  " & strBomName & " = " & blhSetBom & " Soll sein " & True)
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    End If
                Else
                    lstNestSw.Items.Add(ArrViews(k).GetName2 & "  ist nicht activieret!!!")
                End If
            Next

            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            ' The selection used to find the BOM is cleared and the drawing is rebuilt so the
            ' links take effect. Then the sheet in strBlattAkt is reactivated.
            IswModel.ClearSelection2(True)
            IswDrawing.EditRebuild3()

            IswDrawing.ActivateSheet(strBlattAkt)
            swApp.CommandInProgress = False
        Catch ex As Exception
            ' Any exception in the block lands here. The command flag is reset so the application
            ' is not left marked busy, and the message is logged.
            swApp.CommandInProgress = False
            lstNestSw.Items.Add("AnsichtBereinigen: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try


    End Sub
#End Region

#Region "Button Makro SpeichernAls Neu"
    ''' <summary>
    ''' Saves the active part or assembly under a path chosen by the "Speichern in" setting, then
    ''' saves the drawing with the same base name next to it. Three checks run in order: the model
    ''' save, the drawing save, and whether the drawing file exists on disk. The first one that
    ''' fails stops the rest and writes a log entry.
    ''' </summary>
    Private Sub SpeichernAlsNeu(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ' Dokument als Neu und als Zeichnung 
        ActivatedDoc(lstNestSw)
        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nicht für SLDDRW !!!")
            Exit Sub
        End If
        Dim i As Integer
        Dim strSaveInPath As String
        Dim strZeichSpeich As String = ""
        Dim strSpeichIn As String = ""
        Dim strNurReadOnly As String = ""
        ' Each key keeps its last match and stays empty if absent. The read-only option is
        ' compared against the text "True".
        For i = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = "Zeichnung speichern" Then
                strZeichSpeich = ArrEnumWert(i)
            End If
            If ArrEnumName(i) = "Speichern in" Then
                strSpeichIn = ArrEnumWert(i)
            End If
            If ArrEnumName(i) = "Nur schreibgeschutzte Dokumente" Then
                strNurReadOnly = ArrEnumWert(i)
            End If
        Next
        ' With the read-only option on, a model that is open for writing aborts the run before
        ' anything is opened or saved.
        If Not IswModel.IsOpenedReadOnly And strNurReadOnly = "True" Then
            MessageBox.Show("Dokument ist nicht ReadOnly (Makroeinstellungen) !!!")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        Dim ZeichPath As String
        ' Example: ActDocPath "C:\Teile\Welle.SLDPRT" with ActDocExt "SLDPRT" gives
        ' "C:\Teile\Welle.SLDDRW". Replace swaps every occurrence of the extension text in the
        ' path, not only the ending.
        ZeichPath = Replace(ActDocPath, ActDocExt, "SLDDRW")
        Dim blhIsFile As Boolean
        If File.Exists(ZeichPath) Then
            blhIsFile = True

        Else
            ZeichPath = Replace(ActDocPath, ActDocExt, "slddrw")
            If File.Exists(ZeichPath) Then
                blhIsFile = True
            End If
        End If
        Dim blhIsDrw As Boolean
        If blhIsFile Then
            Dim lngError As Integer
            Dim lngWarning As Integer

            ' The drawing is opened only when a file was found. blhIsDrw records whether the open
            ' returned a document, and that later decides whether a drawing save is attempted.
            IswDrawing = swApp.OpenDoc6(ZeichPath, swDocumentTypes_e.swDocDRAWING, 1, "", lngError, lngWarning)
            blhIsDrw = False
            If Not IsNothing(IswDrawing) Then
                blhIsDrw = True
            End If
            ' The same read-only rule applies to the drawing, but only when one was opened.
            If blhIsDrw AndAlso Not IswDrawing.IsOpenedReadOnly And strNurReadOnly = "True" Then
                MessageBox.Show("Dokument ist nicht ReadOnly (Makroeinstellungen) !!!")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
        End If
        ' Opening the drawing made it active, so the model is brought back to the front before
        ' SaveAs, which acts on IswModel.
        swApp.ActivateDoc(ActDocName)
        Select Case strSpeichIn
            Case "In demselben Ordner"
                ' The folder of ActDocPath is rebuilt from every path part except the last, then
                ' ActDocName and ActDocExt are appended. Example: "C:\Teile\Welle.SLDPRT" splits
                ' into "C:", "Teile" and "Welle.SLDPRT", and the loop joins "C:\Teile".
                Dim arrPart() As String = Split(ActDocPath, "\")
                strSaveInPath = arrPart(0)
                Dim j As Integer
                For j = 1 To arrPart.GetUpperBound(0) - 1
                    strSaveInPath = strSaveInPath & "\" & arrPart(j)
                Next
                strSaveInPath = strSaveInPath & "\" & ActDocName & "." & ActDocExt
            Case "Im zuletzt verwendeten Ordner"
                ' The last-used folder gets a trailing backslash if it lacks one, so "D:\Neu" and
                ' "D:\Neu\" both lead to "D:\Neu\" plus name and extension. Only these two setting
                ' values assign strSaveInPath.
                strSaveInPath = Settings.SpAlsOrd
                If Not Strings.Right(strSaveInPath, 1) = "\" Then
                    strSaveInPath = strSaveInPath & "\"
                End If
                strSaveInPath = strSaveInPath & ActDocName & "." & ActDocExt
        End Select
        Beep()

        Dim blhzeichnung As Boolean
        ' The model is saved under the new path. A failed save stops here, before the drawing is
        ' touched.
        blhzeichnung = IswModel.SaveAs(strSaveInPath)

        If Not blhzeichnung Then
            lstNestSw.Items.Add("Dokument ist nicht gespeichert !    " & ActDocPath)
            lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' ActivatedDoc runs again after the save, so ActDocPath used below reflects the model's
        ' new location. If no drawing was opened, the run ends here with only the model saved.
        ActivatedDoc(lstNestSw)
        If Not blhIsDrw Then
            lstNestSw.Items.Add("Keine Zeichnung für :   " & ActDocPath)
            lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Dim strAlteZeichPath As String
        strAlteZeichPath = Replace(ActDocPath, ActDocExt, "SLDDRW")

        ' The drawing opened earlier is activated by its old path and becomes IswModel, so SaveAs
        ' now writes the drawing under the new name.
        swApp.ActivateDoc(ZeichPath)
        IswDrawing = swApp.ActiveDoc
        IswModel = IswDrawing
        blhzeichnung = IswModel.SaveAs(strAlteZeichPath)
        If Not blhzeichnung Then
            lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strAlteZeichPath)
            lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        ' A successful SaveAs result is also checked against the file system.
        If Not File.Exists(strAlteZeichPath) Then
            lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strAlteZeichPath)
            lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Me.Cursor = Cursors.WaitCursor
    End Sub
#End Region

#Region "Button Bgr / Komp Umbenennen"   ' Btn_BgKompUbenen_Click
    ''' <summary>
    ''' Saves the single selected component of an assembly, saves its drawing alongside, and then
    ''' returns to the assembly. There it replaces the component's old title with its new one in the
    ''' names of feature folders and component patterns. The old title comes from the component's
    ''' model before the save, and the new one from the active document after it.
    ''' </summary>
    Private Sub BgKompSpeichern(MaccCommName As String)
        Dim blhOpen As Boolean = True
        ActivatedDoc(lstNestSw)     ' BgKomp
        Dim blhAktiv As Boolean
        Dim AsmDocPath As String = ActDocPath
        If ActDocTyp <> swDocumentTypes_e.swDocASSEMBLY Then
            lstNestSw.Items.Add(" Nur für Baugruppe  " & ActDocExt)
            lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Dim selComp As Component2 = Nothing
        Dim swSelMgr As ISelectionMgr = IswModel.SelectionManager
        Dim IntCountSel As Integer
        IntCountSel = swSelMgr.GetSelectedObjectCount2(-1)
        ' Exactly one selected object is required; zero or several stop the run.
        If IntCountSel <> 1 Then
            MessageBox.Show("Kein Object Selected!!!")
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        Dim strKopieTxtAlt As String = "-x-"
        Dim strKopieTxtNeu As String = "-x-"
        Dim selType As Long
        selType = 0
        selType = swSelMgr.GetSelectedObjectType3(1, -1)
        lstNestSw.Items.Add("swSelMgr.iGetSelectedObjectCount2:   " & swSelMgr.GetSelectedObjectCount2(-1))
        lstNestSw.Items.Add("SelTyp:  " & selType)
        ' Only a component selection does the work. Any other selection type falls through to the
        ' final "Fertig" log.
        If selType = swSelectType_e.swSelCOMPONENTS Then
            Dim selKomp As Component2
            selKomp = swSelMgr.GetSelectedObjectsComponent4(1, -1)
            If IsNothing(selKomp) Then
                MessageBox.Show("Ausgewählte Objekt ist nicht zu kopieren!!!")
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            Dim selKompMod As ModelDoc2
            selKompMod = selKomp.GetModelDoc2()
            strKopieTxtAlt = selKompMod.GetTitle()
            ' A 7-character extension such as ".SLDPRT" is dropped: "Welle.SLDPRT" gives "Welle".
            ' A title shown without its extension is kept.
            If UCase(Strings.Right(strKopieTxtAlt, 7)) Like ".SLD???" Then strKopieTxtAlt = Strings.Left(strKopieTxtAlt, Len(strKopieTxtAlt) - 7)
            lstNestSw.Items.Add("selKomp.GetModelDoc2  " & selKompMod.GetTitle())
            lstNestSw.Items.Add("selKomp.GetModelDoc2  " & selKompMod.GetType())
            lstNestSw.Items.Add("selKomp.GetModelDoc2  " & selKompMod.GetPathName())
            Dim strModHisPath As String
            strModHisPath = selKompMod.GetPathName()
            ' The last six characters of the model path are taken as its type, for example
            ' "SLDPRT" for "C:\Teile\Welle.SLDPRT". The drawing path is built by swapping them for
            ' "SLDDRW", then for "slddrw".
            Dim strTypModHisPath As String = Strings.Right(strModHisPath, 6)
            Dim lngError As Integer
            Dim lngWarning As Integer
            Dim strZeichExt As String
            Dim blhIsFileDrw As Boolean
            strZeichExt = Replace(strModHisPath, strTypModHisPath, "SLDDRW")
            If Not File.Exists(strZeichExt) Then
                strZeichExt = Replace(strModHisPath, strTypModHisPath, "slddrw")
                If File.Exists(strZeichExt) Then
                    blhIsFileDrw = True
                End If
            Else
                blhIsFileDrw = True
            End If
            If blhIsFileDrw Then
                ' blhIsFileDrw ends true only when the drawing file exists and OpenDoc6 returned a
                ' document.
                IswDrawing = swApp.OpenDoc6(strZeichExt, swDocumentTypes_e.swDocDRAWING, 1, "", lngError, lngWarning)
                blhIsFileDrw = False
                If Not IsNothing(IswDrawing) Then
                    blhIsFileDrw = True
                End If
            End If
            ' The component's own part or subassembly is activated if already open and opened
            ' otherwise, so that it becomes the active document instead of the drawing or the
            ' assembly.
            If UCase(strTypModHisPath) = "SLDPRT" Then  ' zuerst Teile öffnen dann Baugruppe
                Dim swHisPart As ModelDoc2
                swHisPart = swApp.ActivateDoc2(strModHisPath, False, blhAktiv)
                If IsNothing(swHisPart) Then
                    IswModel = swApp.OpenDoc6(strModHisPath, swDocumentTypes_e.swDocPART, 1, "", lngError, lngWarning)
                End If

            End If
            If UCase(strTypModHisPath) = "SLDASM" Then
                Dim swHisModAsm As ModelDoc2
                swHisModAsm = swApp.ActivateDoc2(strModHisPath, False, blhAktiv)
                If IsNothing(swHisModAsm) Then
                    IswModel = swApp.OpenDoc6(strModHisPath, swDocumentTypes_e.swDocASSEMBLY, 1, "", lngError, lngWarning)
                End If
            End If
            ' IswModel is taken from whatever is now active, and the component's model is
            ' activated again by path before the rebuild and the save, which both act on IswModel.
            IswModel = swApp.ActiveDoc
            swApp.ActivateDoc2(strModHisPath, False, blhAktiv)

            IswModel.EditRebuild3()
            Dim blhSave As Boolean
            ' A failed save stops the run before the drawing or the assembly feature names are
            ' touched.
            blhSave = IswModel.Save3(512, lngError, lngWarning)
            If Not blhSave Then
                lstNestSw.Items.Add("Dokument ist nicht gespeichert !    " & strModHisPath)
                lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ActivatedDoc(lstNestSw)
            ' The new title gets the same ".SLD???" ending stripped as the old one. If both titles
            ' match, the renaming below leaves names unchanged.
            strKopieTxtNeu = IswModel.GetTitle()
            If UCase(Strings.Right(strKopieTxtNeu, 7)) Like ".SLD???" Then strKopieTxtNeu = Strings.Left(strKopieTxtNeu, Len(strKopieTxtNeu) - 7)
            If Not blhIsFileDrw Then
                lstNestSw.Items.Add("Keine Zeichnung für :   " & strModHisPath)
                lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            ' Zeichnung speichern 
            ActivatedDoc(lstNestSw)     ' BgKomp
            Dim strSaveAsDrwPath As String = ActDocPath
            Dim strAlteZeichPath As String
            ' The drawing target is built from ActDocPath as read after the save, using the same
            ' six-character swap. The drawing is then activated and saved there.
            strAlteZeichPath = Replace(ActDocPath, strTypModHisPath, "SLDDRW")
            swApp.ActivateDoc(strZeichExt)
            IswDrawing = swApp.ActiveDoc
            IswModel = IswDrawing
            blhSave = IswModel.SaveAs(strAlteZeichPath)
            If Not blhSave Then
                lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strAlteZeichPath)
                lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Exit Sub
            End If
            If Not File.Exists(strAlteZeichPath) Then
                lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strAlteZeichPath)
                lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Exit Sub
            End If

            ' AsmDocPath was taken from the assembly before ActDocPath was overwritten, so it
            ' brings the assembly back.
            swApp.ActivateDoc(AsmDocPath)
            ActivatedDoc(lstNestSw)     ' BgKomp
            ' The assembly's feature tree is walked from the first feature onward by
            ' GetNextFeature.
            Dim swFeat As Feature = IswModel.FirstFeature
            Dim HisFeatName As String
            Dim strFuerKopie As String
            Do Until IsNothing(swFeat)
                ' Each feature folder is selected by name, renamed through
                ' SelectedFeatureProperties, and followed by a rebuild. Example: with old title
                ' "Welle" and new title "Welle_2", folder "Schrauben Welle" becomes "Schrauben
                ' Welle_2". A name without the old title is set to itself.
                If swFeat.GetTypeName2 = "FtrFolder" Then
                    HisFeatName = swFeat.Name
                    strFuerKopie = Replace(HisFeatName, strKopieTxtAlt, strKopieTxtNeu)
                    IswModel.Extension.SelectByID2(HisFeatName, "FTRFOLDER", 0, 0, 0, False, 0, Nothing, 0)
                    IswModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, strFuerKopie)

                    lstNestSw.Items.Add("FtrFolder: " & swFeat.Name)
                    lstNestSw.Items.Add(HisFeatName & "   " & strKopieTxtAlt & "   " & strKopieTxtNeu)
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    IswModel.EditRebuild3()
                End If
                ' Derived and local linear component patterns are renamed the same way, but they
                ' are selected as "COMPPATTERN" objects.
                If swFeat.GetTypeName2 = "DerivedHolePattern" Then
                    HisFeatName = swFeat.Name
                    strFuerKopie = Replace(HisFeatName, strKopieTxtAlt, strKopieTxtNeu)
                    IswModel.Extension.SelectByID2(HisFeatName, "COMPPATTERN", 0, 0, 0, False, 0, Nothing, 0)
                    IswModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, strFuerKopie)

                    lstNestSw.Items.Add("DerivedHolePattern: " & swFeat.Name)
                    lstNestSw.Items.Add(HisFeatName & "   " & strKopieTxtAlt & "   " & strKopieTxtNeu)
                    IswModel.EditRebuild3()
                End If
                If swFeat.GetTypeName2 = "LocalLPattern" Then
                    HisFeatName = swFeat.Name
                    strFuerKopie = Replace(HisFeatName, strKopieTxtAlt, strKopieTxtNeu)
                    IswModel.Extension.SelectByID2(HisFeatName, "COMPPATTERN", 0, 0, 0, False, 0, Nothing, 0)
                    IswModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, strFuerKopie)

                    lstNestSw.Items.Add("DerivedHolePattern: " & swFeat.Name)
                    lstNestSw.Items.Add(HisFeatName & "   " & strKopieTxtAlt & "   " & strKopieTxtNeu)
                    IswModel.EditRebuild3()
                End If
                swFeat = swFeat.GetNextFeature()
            Loop
        End If

        ' The closing log line is written whether or not the selection was a component.
        lstNestSw.Items.Add("***************************************************            Fertig !!!             ****************************************")
        lstNestSw.Items.Add("")
        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
    End Sub
#End Region

#Region "Button MacroOdner Create"
    ''' <summary>
    ''' Creates, or overwrites, an empty text file named OrdnerName inside OrdnerPath through the
    ''' Windows scripting FileSystemObject; no folder is created.
    ''' </summary>
    Private Sub OrdnerCreate(OrdnerPath As String, OrdnerName As String)
        Dim objShell = CreateObject("Scripting.FileSystemObject")
        Dim lngAntwort = objShell.CreateTextFile(OrdnerPath + "\" + OrdnerName, True)
    End Sub
#End Region


#Region "Button Datenbank Assembly Config"


    ''' <summary>
    ''' Returns column LesenIn from the row of table Tabele whose ID equals Id, or "-x-" when Id is
    ''' zero or negative or no row matches. A failure while reading shows a message box, and the
    ''' method returns the value held so far. Opening the connection happens outside the Try, so an
    ''' error there reaches the caller.
    ''' </summary>
    Private Function WertStrAuslesenId(ConnStr As String, Tabele As String, Id As Long, LesenIn As String) As String
        ' LesenIn ist der Name der Spalte im datenbanken Table
        Dim strWert As String = "-x-"
        Dim SqliteConn As New SQLiteConnection(ConnStr)
        SqliteConn.Open()
        Dim Command As SQLiteCommand = SqliteConn.CreateCommand

        ' The table name is wrapped in square brackets with each "]" doubled, so "Teile]x" becomes
        ' "[Teile]]x]". Id is a Long, so only its digits enter the SQL.
        Command.CommandText = "SELECT * FROM [" & Replace(Tabele, "]", "]]") & "] WHERE ID = " & Id & ";"

        Dim Reader As SQLiteDataReader

        strWert = "-x-"
        ' A non-positive ID skips the query and returns the sentinel after closing the connection.
        If Id <= 0 Then
            SqliteConn.Close()
            Return strWert
        End If
        Try
            Reader = Command.ExecuteReader
            ' If several rows share the ID, the last one read wins. A database NULL in the column
            ' cannot become a String, so it ends in the Catch.
            While Reader.Read
                strWert = Reader.Item(LesenIn)
            End While
            Reader.Close()
            SqliteConn.Close()
            If SqliteConn IsNot Nothing Then                ' Schliesen von db
                If SqliteConn.State = ConnectionState.Open Then
                    SqliteConn.Close()
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(" WertStrAuslesenId", ex.Message)
        End Try
        Return strWert
    End Function
#End Region

End Class
End Namespace
