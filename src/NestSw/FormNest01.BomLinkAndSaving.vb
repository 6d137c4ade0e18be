' Links drawing views to a bill of materials, saves the active part or assembly and its drawing
' under a new path, saves a selected assembly component and renames the matching assembly
' features, and reads single values from a SQLite database. The methods share form state: swApp,
' IswModel and IswDrawing, the ActDoc fields that ActivatedDoc refreshes, strBomName, and the
' sheet and view arrays. Options arrive as parallel name and value arrays and are looked up by
' their German labels. Progress and errors go to lstNestSw, which is scrolled to the last entry
' after each block of messages.
Imports System.IO
Imports System
Imports System.Data.OleDb
Imports System.Data
Imports System.Data.SQLite
Imports System.Math
Imports SolidWorks.Interop.swcommands
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks

Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only on a drawing. It finds the BOM in the current selection, then walks ArrViews and
    ''' links each visible view to that BOM by name. strBlatt and ArrViews are paired by index, so
    ''' the sheet at strBlatt(i) must hold the view at ArrViews(i), and strBlatt needs at least as
    ''' many entries as ArrViews.
    ''' </summary>
    Private Sub AnsichteAnStueckliste(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        If Not ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Return
        End If
        IswDrawing = IswModel
        Try
            ' CommandInProgress stays True for the whole batch of API calls. Every exit path
            ' below, including the Catch, sets it back to False so SolidWorks is not left in that
            ' state.
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True

            If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
                lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Return
            End If

            ' An upper bound of -1 means the option arrays are empty, so there is nothing to read.
            If ArrEnumName.GetUpperBound(0) < 0 Then
                MessageBox.Show("Keine Enumeration !!!")
                Me.Cursor = Cursors.Default
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Return
            End If

            Dim strBereich As String = ""
            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Bereich" Then strBereich = ArrEnumWert(i)
            Next

            Dim IswSelM As ISelectionMgr = IswModel.SelectionManager
            IswDrawing = IswModel

            Dim swBomFeat As IBomFeature = Nothing

            ' Selection indices in the selection manager start at 1. A selected BOM feature and a
            ' selected BOM table annotation both lead to the same IBomFeature.
            For i As Integer = 1 To IswSelM.GetSelectedObjectCount2(0)
                Select Case IswSelM.GetSelectedObjectType3(i, -1)
                    Case swSelectType_e.swSelBOMFEATURES
                        swBomFeat = IswSelM.GetSelectedObject(i)
                        strBomName = swBomFeat.Name
                        lstNestSw.Items.Add("BomFeature Selected:   " & strBomName)

                    Case swSelectType_e.swSelANNOTATIONTABLES
                        Dim swBOMAnnotation As IBomTableAnnotation = IswSelM.GetSelectedObject(i)
                        swBomFeat = swBOMAnnotation.BomFeature
                        ' "-x-" marks "no BOM chosen yet", so strBomName must hold "-x-" before
                        ' this method runs. A table selection aborts when a name is already set. A
                        ' selected BOM feature simply overwrites the name.
                        If strBomName <> "-x-" Then
                            MessageBox.Show("Mehr als eine Stückliste gewählt!!!")
                            Me.Cursor = Cursors.Default
                            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                            Return
                        End If
                        strBomName = swBomFeat.Name
                        lstNestSw.Items.Add(" BomTableAnnotation:   " & strBomName)

                End Select
            Next

            ' Both Nothing and the "-x-" sentinel mean the selection held no BOM, and both stop
            ' the method before any view is touched.
            If IsNothing(strBomName) Then
                MessageBox.Show("Keine Stückliste gewählt!!!")
                Me.Cursor = Cursors.Default
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Return
            End If

            If strBomName = "-x-" Then
                MessageBox.Show("Keine Stückliste gewählt!!!")
                Me.Cursor = Cursors.Default
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Return
            End If

            swApp.CommandInProgress = True

            For i As Integer = 0 To ArrViews.GetUpperBound(0)
                Dim eRet As Boolean
                Dim SwView As IView

                ' The sheet must be active before ActivateView can find a view on it by name.
                IswDrawing.ActivateSheet(strBlatt(i))

                Dim bRetVal = False
                bRetVal = IswDrawing.ActivateView(ArrViews(i).GetName2)
                If bRetVal Then
                    SwView = IswDrawing.ActiveDrawingView
                    If SwView.GetVisible Then
                        ' The view stays tied to the named BOM. The log shows the returned flag
                        ' next to the expected True, so failed links stand out.
                        eRet = SwView.SetKeepLinkedToBOM(True, strBomName)
                        lstNestSw.Items.Add(SwView.Name & " verbinden mit:  " & strBomName & " = " & eRet & " Soll sein " & True)
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    End If
                Else
                    lstNestSw.Items.Add(ArrViews(i).GetName2 & "  ist nicht activieret!!!")
                End If
            Next
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            ' Clears the selection and rebuilds so the links take effect. It then returns to the
            ' sheet that was active before, strBlattAkt.
            IswModel.ClearSelection2(True)
            IswDrawing.EditRebuild3()
            IswDrawing.ActivateSheet(strBlattAkt)
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
        Catch ex As Exception
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("AnsichtBereinigen: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Saves a part or assembly under a new path, then saves its same-named drawing, if one exists,
    ''' next to it. When the option "Nur schreibgeschutzte Dokumente" is "True", the method only
    ''' proceeds if both the model and its drawing were opened read-only.
    ''' </summary>
    Private Sub SpeichernAlsNeu(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        ActivatedDoc(lstNestSw)

        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nicht für SLDDRW !!!")
            Return
        End If

        Dim strSpeichern = ""
        Dim strSpeichernIn = ""
        Dim strRo = ""
        For i = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = "Zeichnung speichern" Then strSpeichern = ArrEnumWert(i)
            If ArrEnumName(i) = "Speichern in" Then strSpeichernIn = ArrEnumWert(i)
            If ArrEnumName(i) = "Nur schreibgeschutzte Dokumente" Then strRo = ArrEnumWert(i)
        Next

        If IswModel.IsOpenedReadOnly = False And strRo = "True" Then
            MessageBox.Show("Dokument ist nicht ReadOnly (Makroeinstellungen) !!!")
            Me.Cursor = Cursors.Default
            Return
        End If

        ' ActDocExt has no dot, as the path built further down shows. For "C:\Teile\Blech.SLDPRT"
        ' with ext "SLDPRT", the drawing path becomes "C:\Teile\Blech.SLDDRW". The upper-case
        ' spelling is tried first, then lower case.
        Dim strPfadPrt = Replace(ActDocPath, ActDocExt, "SLDDRW")
        Dim bOpenDrw As Boolean = False
        If IO.File.Exists(strPfadPrt) Then bOpenDrw = True
        If Not bOpenDrw Then
            strPfadPrt = Replace(ActDocPath, ActDocExt, "slddrw")
            If IO.File.Exists(strPfadPrt) Then bOpenDrw = True
        End If
        If bOpenDrw Then
            Dim iError As Integer
            Dim iWarning As Integer
            ' Opens the drawing silently so it is in memory for the second SaveAs. bOpenDrw is
            ' then reset so it is True only if the open really returned a document.
            IswDrawing = swApp.OpenDoc6(strPfadPrt, swDocumentTypes_e.swDocDRAWING, swOpenDocOptions_e.swOpenDocOptions_Silent,
                                        "", iError, iWarning)
            bOpenDrw = False
            If Not IsNothing(IswDrawing) Then bOpenDrw = True
            If bOpenDrw AndAlso Not IswDrawing.IsOpenedReadOnly And strRo = "True" Then
                MessageBox.Show("Dokument ist nicht ReadOnly (Makroeinstellungen) !!!")
                Me.Cursor = Cursors.Default
                Return
            End If
        End If

        ' Brings the model back to the front after the drawing was opened, before the model is
        ' saved.
        swApp.ActivateDoc(ActDocName)

        Dim strPfadDraw As String
        ' Rebuilds the model's folder from every path element except the last. For
        ' "C:\Teile\Blech.SLDPRT" the elements are "C:", "Teile" and "Blech.SLDPRT", which gives
        ' "C:\Teile". ActDocName and the extension are then appended.
        If strSpeichernIn = "In demselben Ordner" Then
            Dim tasArry() As String = Split(ActDocPath, "\")
            strPfadDraw = tasArry(0)
            For nn As Integer = 1 To tasArry.GetUpperBound(0) - 1
                strPfadDraw = strPfadDraw & "\" & tasArry(nn)
            Next
            strPfadDraw = strPfadDraw & "\" & ActDocName & "." & ActDocExt
        ElseIf strSpeichernIn = "Im zuletzt verwendeten Ordner" Then
            ' Uses the last folder kept in Settings.SpAlsOrd and adds a missing trailing
            ' backslash. For example, "D:\Ablage" gives "D:\Ablage\" plus the name and extension.
            strPfadDraw = Settings.SpAlsOrd
            If Not Strings.Right(strPfadDraw, 1) = "\" Then strPfadDraw = strPfadDraw & "\"
            strPfadDraw = strPfadDraw & ActDocName & "." & ActDocExt
        End If
        Beep()
        Dim retVal As Boolean

        retVal = IswModel.SaveAs(strPfadDraw)
        If retVal = False Then
            lstNestSw.Items.Add("Dokument ist nicht gespeichert !    " & ActDocPath)
            lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Return
        End If

        ' Refreshes the ActDoc fields after the save. The drawing path below is then derived from
        ' the model's new path rather than the old one.
        ActivatedDoc(lstNestSw)

        If bOpenDrw = False Then
            lstNestSw.Items.Add("Keine Zeichnung für :   " & ActDocPath)
            lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Return
        End If

        Dim strPfadDrw = Replace(ActDocPath, ActDocExt, "SLDDRW")

        ' The drawing is found again through its original path, strPfadPrt, and becomes both
        ' IswDrawing and IswModel for the save that follows.
        swApp.ActivateDoc(strPfadPrt)
        IswDrawing = swApp.ActiveDoc
        IswModel = IswDrawing

        retVal = IswModel.SaveAs(strPfadDrw)
        If retVal = False Then
            lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strPfadDrw)
            lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Return
        End If

        ' Checks the disk as well as SaveAs's return value, so a reported success with no file
        ' present is still logged as a failure.
        If Not IO.File.Exists(strPfadDrw) Then
            lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & strPfadDrw)
            lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default
            Return
        End If
        Me.Cursor = Cursors.WaitCursor

    End Sub

    ''' <summary>
    ''' In an assembly, saves the one selected component's document and its drawing. It then renames
    ''' feature folders and component patterns in the assembly whose names contain the component's
    ''' old title, replacing it with the title the component has after saving.
    ''' </summary>
    Private Sub BgKompSpeichern(MaccCommName As String)

        Dim bResult As Boolean = True

        ActivatedDoc(lstNestSw)
        Dim bActivate As Boolean
        Dim strAsmPfad As String = ActDocPath
        Dim iError As Integer
        Dim iWarning As Integer
        If Not ActDocTyp = swDocumentTypes_e.swDocASSEMBLY Then
            lstNestSw.Items.Add(" Nur für Baugruppe  " & ActDocExt)
            lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
            lstNestSw.Items.Add("")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Me.Cursor = Cursors.Default

            Return
        End If

        Dim selKomp As Component2 = Nothing

        Dim IswSelM As ISelectionMgr = IswModel.SelectionManager
        ' The selection must contain exactly one object, and only a component is processed. Any
        ' other single selection skips straight to the final "Fertig" message.
        If Not IswSelM.GetSelectedObjectCount2(-1) = 1 Then
            MessageBox.Show("Kein Object Selected!!!")
            Me.Cursor = Cursors.Default
            Return
        End If


        ' "-x-" is the placeholder until each title is read. strDRW ends up holding the
        ' component's title before saving, and strSLD its title after saving.
        Dim strDRW As String = "-x-"
        Dim strSLD As String = "-x-"

        Dim longType As Long = 0
        longType = IswSelM.GetSelectedObjectType3(1, -1)

        lstNestSw.Items.Add("swSelMgr.iGetSelectedObjectCount2:   " & IswSelM.GetSelectedObjectCount2(-1))
        lstNestSw.Items.Add("SelTyp:  " & longType)
        If longType = swSelectType_e.swSelCOMPONENTS Then
            selKomp = IswSelM.GetSelectedObjectsComponent4(1, -1)
            If IsNothing(selKomp) Then
                MessageBox.Show("Ausgewählte Objekt ist nicht zu kopieren!!!")
                Me.Cursor = Cursors.Default
                Return
            End If

            Dim KompIswModel As ModelDoc2 = selKomp.GetModelDoc2()
            strDRW = KompIswModel.GetTitle
            ' Removing the last 7 characters drops ".SLDPRT" or ".SLDASM" from the title, so
            ' "Bracket.SLDPRT" gives "Bracket". A title shown without its extension is kept.
            If UCase(Strings.Right(strDRW, 7)) Like ".SLD???" Then strDRW = Strings.Left(strDRW, Len(strDRW) - 7)
            lstNestSw.Items.Add("selKomp.GetModelDoc2  " & KompIswModel.GetTitle)
            lstNestSw.Items.Add("selKomp.GetModelDoc2  " & KompIswModel.GetType)
            lstNestSw.Items.Add("selKomp.GetModelDoc2  " & KompIswModel.GetPathName)

            Dim strFileName As String = KompIswModel.GetPathName
            ' The last six characters are taken as the extension. For "C:\B\Winkel.SLDPRT" this
            ' gives "SLDPRT", and the drawing is looked for at "C:\B\Winkel.SLDDRW".
            Dim strRight As String = Strings.Right(strFileName, 6)
            Dim strPfadDrw = Replace(strFileName, strRight, "SLDDRW")
            Dim bOpenDrw As Boolean = False
            If Not IO.File.Exists(strPfadDrw) Then
                strPfadDrw = Replace(strFileName, strRight, "slddrw")
                If IO.File.Exists(strPfadDrw) Then bOpenDrw = True
            Else
                bOpenDrw = True
            End If
            If bOpenDrw Then
                IswDrawing = swApp.OpenDoc6(strPfadDrw, swDocumentTypes_e.swDocDRAWING, swOpenDocOptions_e.swOpenDocOptions_Silent,
                                        "", iError, iWarning)
                bOpenDrw = False
                If Not IsNothing(IswDrawing) Then bOpenDrw = True
            End If

            ' ActivateDoc2 returns Nothing when the document is not loaded. Only then is the part
            ' or assembly opened silently, after which the active document becomes IswModel.
            If UCase(strRight) = "SLDPRT" Then
                Dim docPrt As ModelDoc2 = swApp.ActivateDoc2(strFileName, False, bActivate)
                If IsNothing(docPrt) Then
                    IswModel = swApp.OpenDoc6(strFileName, swDocumentTypes_e.swDocPART, swOpenDocOptions_e.swOpenDocOptions_Silent,
                                            "", iError, iWarning)
                End If
            End If

            If UCase(strRight) = "SLDASM" Then
                Dim docPrt As ModelDoc2 = swApp.ActivateDoc2(strFileName, False, bActivate)
                If IsNothing(docPrt) Then
                    IswModel = swApp.OpenDoc6(strFileName, swDocumentTypes_e.swDocASSEMBLY, swOpenDocOptions_e.swOpenDocOptions_Silent,
                                            "", iError, iWarning)
                End If
            End If
            IswModel = swApp.ActiveDoc
            swApp.ActivateDoc2(strFileName, False, bActivate)

            IswModel.EditRebuild3()

            Dim retVal As Boolean
            Dim error0, warning11 As Integer
            ' The component is rebuilt and saved with swSaveAsOptions_CopyAndOpen. A False result
            ' stops the method before the drawing or assembly is changed.
            retVal = IswModel.Save3(swSaveAsOptions_e.swSaveAsOptions_CopyAndOpen, error0, warning11)
            If retVal = False Then
                lstNestSw.Items.Add("Dokument ist nicht gespeichert !    " & strFileName)
                lstNestSw.Items.Add("  **********************   Abgebrochen !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Return
            End If

            ActivatedDoc(lstNestSw)

            ' Reads the title after saving, again without its extension. For example,
            ' "Winkel_2.SLDPRT" gives "Winkel_2".
            strSLD = IswModel.GetTitle()
            If UCase(Strings.Right(strSLD, 7)) Like ".SLD???" Then strSLD = Strings.Left(strSLD, Len(strSLD) - 7)

            If bOpenDrw = False Then
                lstNestSw.Items.Add("Keine Zeichnung für :   " & strFileName)
                lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Return
            End If

            ActivatedDoc(lstNestSw)
            strFileName = ActDocPath
            ' The new drawing path is the current document's path with the extension found earlier
            ' replaced by "SLDDRW".
            Dim newDrwDocFileName As String = Replace(ActDocPath, strRight, "SLDDRW")

            ' The drawing is activated by its original path, strPfadDrw, before it is saved under
            ' the new name.
            swApp.ActivateDoc(strPfadDrw)
            IswDrawing = swApp.ActiveDoc
            IswModel = IswDrawing

            retVal = IswModel.SaveAs(newDrwDocFileName)
            If retVal = False Then
                lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & newDrwDocFileName)
                lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Return
            End If

            If Not IO.File.Exists(newDrwDocFileName) Then
                lstNestSw.Items.Add("Zeichnung ist nicht gespeichert !    " & newDrwDocFileName)
                lstNestSw.Items.Add("  **********************   Model ohne Zeichnung gespeichert !!!   *****************************  ")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Me.Cursor = Cursors.Default
                Return
            End If

            ' Returns to the assembly whose path was kept at the start. The ActDoc fields are then
            ' refreshed before the feature tree is walked.
            swApp.ActivateDoc(strAsmPfad)
            ActivatedDoc(lstNestSw)

            Dim ftFeat1 As Feature
            ftFeat1 = IswModel.FirstFeature()
            ' Walks the feature tree through GetNextFeature until it returns Nothing. A folder
            ' named "Winkel-Teile", with strDRW "Winkel" and strSLD "Winkel_2", becomes
            ' "Winkel_2-Teile". Names without the old title are passed through Replace unchanged.
            Do
                If IsNothing(ftFeat1) = True Then Exit Do
                If ftFeat1.GetTypeName2() = "FtrFolder" Then
                    Dim oldFeatName As String = ftFeat1.Name
                    Dim newFeatName As String = Replace(oldFeatName, strDRW, strSLD)
                    IswModel.Extension.SelectByID2(oldFeatName, "FTRFOLDER", 0, 0, 0, False, 0, Nothing, 0)
                    ' SelectedFeatureProperties renames the feature that SelectByID2 just
                    ' selected, and each rename is followed by a rebuild.
                    IswModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, newFeatName)
                    lstNestSw.Items.Add("FtrFolder: " & ftFeat1.Name)
                    lstNestSw.Items.Add(oldFeatName & "   " & strDRW & "   " & strSLD)
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    IswModel.EditRebuild3()
                End If

                ' Both pattern types are selected under the type "COMPPATTERN" before they are
                ' renamed.
                If ftFeat1.GetTypeName2() = "DerivedHolePattern" Then
                    Dim oldFeatName As String = ftFeat1.Name
                    Dim newFeatName As String = Replace(oldFeatName, strDRW, strSLD)

                    IswModel.Extension.SelectByID2(oldFeatName, "COMPPATTERN", 0, 0, 0, False, 0, Nothing, 0)
                    IswModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, newFeatName)
                    lstNestSw.Items.Add("DerivedHolePattern: " & ftFeat1.Name)
                    lstNestSw.Items.Add(oldFeatName & "   " & strDRW & "   " & strSLD)
                    IswModel.EditRebuild3()
                End If
                If ftFeat1.GetTypeName2() = "LocalLPattern" Then
                    Dim oldFeatName As String = ftFeat1.Name
                    Dim newFeatName As String = Replace(oldFeatName, strDRW, strSLD)

                    IswModel.Extension.SelectByID2(oldFeatName, "COMPPATTERN", 0, 0, 0, False, 0, Nothing, 0)
                    IswModel.SelectedFeatureProperties(0, 0, 0, 0, 0, 0, 0, True, False, newFeatName)
                    lstNestSw.Items.Add("DerivedHolePattern: " & ftFeat1.Name)
                    lstNestSw.Items.Add(oldFeatName & "   " & strDRW & "   " & strSLD)

                    IswModel.EditRebuild3()
                End If
                ftFeat1 = ftFeat1.GetNextFeature
            Loop
        End If

        lstNestSw.Items.Add("***************************************************            Fertig !!!             ****************************************")
        lstNestSw.Items.Add("")
        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

    End Sub

    ''' <summary>
    ''' Uses the COM Scripting.FileSystemObject to create an empty text file at
    ''' OrdnerPath\OrdnerName. The True argument overwrites a file that already exists.
    ''' </summary>
    Private Sub OrdnerCreate(OrdnerPath As String, OrdnerName As String)
        Dim FileSystem = CreateObject("Scripting.FileSystemObject")
        Dim TextFile = FileSystem.CreateTextFile(OrdnerPath & "\" & OrdnerName, True)
    End Sub

    ''' <summary>
    ''' Returns column LesenIn from the row whose ID equals Id. The result is "-x-" when Id is zero
    ''' or less, or when no row matches. If several rows match, the last one read wins.
    ''' </summary>
    Private Function WertStrAuslesenId(ConnStr As String, Tabele As String, Id As Int64, LesenIn As String) As String

        Dim mySQLite As SQLiteConnection = New SQLiteConnection(ConnStr)
        mySQLite.Open()
        Dim mycommand As SQLiteCommand = mySQLite.CreateCommand
        mycommand.CommandText = "SELECT * FROM " & Tabele & " WHERE ID = " & Id & ";"
        Dim strWert As String = "-x-"

        If Id <= 0 Then Return strWert

        Try
            Dim reader As SQLiteDataReader = mycommand.ExecuteReader()
            While reader.Read()
                strWert = reader(LesenIn)
            End While
            reader.Close()
            mySQLite.Close()
            If Not IsNothing(mySQLite) Then
                If mySQLite.State = ConnectionState.Open Then
                    mySQLite.Close()
                End If
            End If
        Catch ex As Exception
            ' The method name is shown as the message text and the exception message as the
            ' caption. strWert keeps whatever it held when the error occurred.
            MessageBox.Show(" WertStrAuslesenId", ex.Message)
        End Try

        Return strWert
    End Function

    ''' <summary>
    ''' The rows are read in ascending ID order and the last ID read is kept, so the result is the
    ''' largest ID. For example, IDs 3, 7 and 12 give 12. An empty table gives 0.
    ''' </summary>
    Private Function WertIdMax(ConnStr As String, Tabele As String) As Long

        Dim mySQLite As SQLiteConnection = New SQLiteConnection(ConnStr)
        Dim mycommand As SQLiteCommand = mySQLite.CreateCommand
        mycommand.CommandText = ""

        mySQLite.Open()
        mycommand = mySQLite.CreateCommand()

        Dim intWert As Long = 0
        mycommand.CommandText = "SELECT * FROM " & Tabele & " ORDER By ID;"

        Try
            Dim reader As SQLiteDataReader = mycommand.ExecuteReader()
            While reader.Read()
                intWert = CLng(reader("ID"))
            End While
            reader.Close()
            mySQLite.Close()
            If Not IsNothing(mySQLite) Then
                If mySQLite.State = ConnectionState.Open Then
                    mySQLite.Close()
                End If
            End If

        Catch ex As Exception
            MessageBox.Show("WertIdMax", ex.Message)
        End Try
        Return intWert
    End Function

    ''' <summary>
    ''' Filters on FieldA alone when FieldB is "-x-", otherwise on FieldA and FieldB together.
    ''' Filter values are passed as parameters, with Nothing sent as "". It returns LesenIn from the
    ''' last matching row, or "-x-" when no row matches.
    ''' </summary>
    Private Function WertStrAuslesen(ConnStr As String, Tabele As String, FieldA As String, FieldFilterA As String, FieldB As String, FieldFilterB As String, LesenIn As String) As String

        Dim mySQLite As SQLiteConnection = New SQLiteConnection(ConnStr)
        Dim mycommand As SQLiteCommand = mySQLite.CreateCommand
        mycommand.CommandText = ""

        mySQLite.Open()
        mycommand = mySQLite.CreateCommand()

        Dim strWert As String = "-x-"
        If FieldB = "-x-" Then
            mycommand.CommandText = "Select * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA;"
            mycommand.Parameters.AddWithValue("@FilterA", If(FieldFilterA, ""))
        Else
            mycommand.CommandText = "SELECT * FROM " & Tabele & " WHERE " & FieldA & " = @FilterA" &
                    " And " & FieldB & " = @FilterB;"
            mycommand.Parameters.AddWithValue("@FilterA", If(FieldFilterA, ""))
            mycommand.Parameters.AddWithValue("@FilterB", If(FieldFilterB, ""))
        End If

        Try
            Dim reader As SQLiteDataReader = Nothing
            reader = mycommand.ExecuteReader()
            While reader.Read()
                strWert = reader(LesenIn)
            End While
            reader.Close()
            mySQLite.Close()
            If Not IsNothing(mySQLite) Then
                If mySQLite.State = ConnectionState.Open Then
                    mySQLite.Close()
                End If
            End If
        Catch ex As Exception
            ' Shows the value read so far as the text and the exception message as the caption.
            MessageBox.Show(strWert, ex.Message)
        End Try

        Return strWert
    End Function

End Class
End Namespace
