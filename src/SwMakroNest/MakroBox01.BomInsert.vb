' Inserts a bill of materials table into the open drawing for the selected drawing view, driven by
' name/value option arrays, and logs each step to the lstNestSw list box. StueckListeEin checks
' that a drawing is active and that a drawing view is selected, parses the options, and can first
' delete the document's existing BOM tables. It then inserts the table and, if asked, re-anchors
' it at a position computed from the AnchorX/AnchorY expressions. Finally it walks one or all
' sheets and links matching views to the new table. It relies on the shared IswModel and
' IswDrawing fields and on the order ActivatedDoc, selection check, insert, anchor, link, and a
' last return to the starting sheet.
Imports System.IO
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits Form

    ''' <summary>
    ''' Option names are matched in ArrEnumName, and each value is read from ArrEnumWert at the same
    ''' index, so the two arrays must run in parallel. An option that is not present keeps its empty
    ''' default.
    ''' </summary>
    Private Sub StueckListeEin(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        ' ActDocTyp is read right after ActivatedDoc(lstNestSw), and only drawing documents get
        ' past this check.
        ActivatedDoc(lstNestSw)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nur für SLDDRW !!!")
            Exit Sub
        End If
        Dim AnchorPointUse As String = ""
        Dim pX As String = ""
        Dim pY As String = ""
        Dim AnchorTyp As String = ""
        Dim StueckTyp As String = ""
        Dim konfig As String = ""
        Dim TemplatePath As String = ""
        Dim Hidden As String = ""
        Dim Numr As String = ""
        Dim DetailedCuts As String = ""
        Dim DrawAsmOrder As String = ""
        Dim AsOneItem As String = ""
        Dim StListUebers As String = ""
        Dim Bereich As String = ""
        Dim AnchorX As String = ""
        Dim AnchorY As String = ""
        Dim AllView As String = ""


        Try
            ' Each name is compared exactly, including case and spaces; if a name occurs twice,
            ' the later value wins.
            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Ankerpunkt verwenden" Then AnchorPointUse = ArrEnumWert(i)
                If ArrEnumName(i) = "Pos-X" Then pX = ArrEnumWert(i)
                If ArrEnumName(i) = "Pos-Y" Then pY = ArrEnumWert(i)
                If ArrEnumName(i) = "AnchorType" Then AnchorTyp = ArrEnumWert(i)
                If ArrEnumName(i) = "Stückliste Type" Then StueckTyp = ArrEnumWert(i)
                If ArrEnumName(i) = "Configuration" Then konfig = ArrEnumWert(i)
                If ArrEnumName(i) = "TableTemplate" Then TemplatePath = ArrEnumWert(i)
                If ArrEnumName(i) = "Hidden" Then Hidden = ArrEnumWert(i)
                If ArrEnumName(i) = "Nummerierung" Then Numr = ArrEnumWert(i)
                If ArrEnumName(i) = "Detaillierte Schnittliste" Then DetailedCuts = ArrEnumWert(i)
                If ArrEnumName(i) = "Baugruppenanordnung folgen" Then DrawAsmOrder = ArrEnumWert(i)
                If ArrEnumName(i) = "Als eine Positionsnummer anzeigen" Then AsOneItem = ArrEnumWert(i)
                If ArrEnumName(i) = "Vorhandene Stückliste löschen" Then StListUebers = ArrEnumWert(i)
                If ArrEnumName(i) = "Alle Ansichte" Then AllView = ArrEnumWert(i)
                If ArrEnumName(i) = "Bereich" Then Bereich = ArrEnumWert(i)
                If ArrEnumName(i) = "AnchorX" Then AnchorX = ArrEnumWert(i)
                If ArrEnumName(i) = "AnchorY" Then AnchorY = ArrEnumWert(i)
            Next

            Dim swSelMgr As ISelectionMgr = IswModel.SelectionManager
            Dim SelTyp As Long
            ' Only the type of the first selected item (any mark) is checked, so a view must be
            ' the first thing selected.
            SelTyp = swSelMgr.GetSelectedObjectType3(1, -1)

            lstNestSw.Items.Add("swSelMgr.iGetSelectedObjectCount2:  " & swSelMgr.GetSelectedObjectCount2(-1))
            lstNestSw.Items.Add("SelTyp:  " & SelTyp)
            ' Selecting the last entry scrolls the list box so the newest log line stays visible;
            ' the same pattern recurs below.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            Dim swVie As IView

            If SelTyp = swSelectType_e.swSelDRAWINGVIEWS Then
                swVie = swSelMgr.GetSelectedObject(1)
            Else
                MessageBox.Show("Es muss ein Ansicht gewählt sein!!! ")
                Exit Sub
            End If

            ' The drawing interface is taken from the same model object, which is valid because
            ' the document type was already checked.
            IswDrawing = IswModel

            Dim AnchorPointUseBool As Boolean
            ' Boolean options accept only the exact strings "True" and "False"; any other text
            ' leaves the default False.
            If AnchorPointUse = "False" Then AnchorPointUseBool = False
            If AnchorPointUse = "True" Then AnchorPointUseBool = True

            ' The point is turned into the current culture's decimal separator before CDbl, which
            ' parses using that culture. The values are fractions of the sheet size. For example, 0.5 on a 0.42 m
            ' wide sheet places the table at 0.21 m.
            Dim dDX As Double = CDbl(Replace(pX, ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator))
            Dim dDY As Double = CDbl(Replace(pY, ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator))
            ' CInt and CDbl throw on empty or non-numeric text, so a missing Pos-X, Pos-Y,
            ' AnchorType or Stückliste Type option ends in the outer Catch before anything is
            ' inserted.
            Dim iAnchorT As Integer = CInt(AnchorTyp)
            Dim iStueckTyp As Integer = CInt(StueckTyp)
            Dim VariantPosBom As Boolean

            If Not System.IO.File.Exists(TemplatePath) Then
                MessageBox.Show("StueckListeEin: Template existiert nicht!!!   " & TemplatePath)
                Exit Sub
            End If
            Dim RevHidden As Boolean
            If Hidden = "False" Then RevHidden = False
            If Hidden = "True" Then RevHidden = True

            Dim IntNumr As Integer = CInt(Numr)
            ' BOM type 3 overrides the Nummerierung option and always passes numbering value 3.
            If iStueckTyp = 3 Then IntNumr = 3
            Dim DetailedCutsBool As Boolean
            If DetailedCuts = "False" Then DetailedCutsBool = False
            If DetailedCuts = "True" Then DetailedCutsBool = True

            Dim DrawAsmOrderBool As Boolean
            If DrawAsmOrder = "False" Then DrawAsmOrderBool = False
            If DrawAsmOrder = "True" Then DrawAsmOrderBool = True


            Dim AsOneItemB As Boolean
            If AsOneItem = "False" Then AsOneItemB = False
            If AsOneItem = "True" Then AsOneItemB = True

            Dim StListUebersBool As Boolean
            If StListUebers = "False" Then StListUebersBool = False
            If StListUebers = "True" Then StListUebersBool = True

            ' Unlike the other flags, this one defaults to True, so view linking runs unless the
            ' option is exactly "False".
            Dim AllViewBool As Boolean = True
            If AllView = "False" Then AllViewBool = False
            If AllView = "True" Then AllViewBool = True

            Dim Schnlesvbool As Boolean
            ' "Blatt" limits the view linking loop to the starting sheet; "Dokument" covers every
            ' sheet; any other value behaves like "Blatt".
            If Bereich = "Blatt" Then Schnlesvbool = False
            If Bereich = "Dokument" Then Schnlesvbool = True

            Dim eigSheet As ISheet
            eigSheet = IswDrawing.GetCurrentSheet
            ' The starting sheet's name is kept so the method can return to it after the sheet
            ' loop switches sheets.
            Dim eigSheetName As String = eigSheet.GetName

            ' Deletion walks every feature of the whole document, not only the current sheet, and
            ' removes each BomFeat together with its children.
            If StListUebersBool Then
                Dim swFeat As IFeature
                swFeat = IswModel.FirstFeature
                While Not swFeat Is Nothing
                    If swFeat.GetTypeName = "BomFeat" Then
                        Dim swBomFeature As IBomFeature
                        swBomFeature = swFeat.GetSpecificFeature2
                        lstNestSw.Items.Add(swBomFeature.Name)
                        ' Clearing first makes the appended Select2 leave only this feature
                        ' selected, so DeleteSelection2 removes just this table.
                        IswModel.ClearSelection2(True)
                        swFeat.Select2(True, 0)
                        If IswModel.Extension.DeleteSelection2(swDeleteSelectionOptions_e.swDelete_Children) Then
                            lstNestSw.Items.Add("Stückliste gelöscht !!! " & swFeat.Name)
                            lstNestSw.Items.Add("")
                            ' The walk starts again after a deletion; a table that was not deleted
                            ' is stepped over.
                            swFeat = IswModel.FirstFeature
                        Else
                            lstNestSw.Items.Add("Stückliste nicht gelöscht !!! " & swFeat.Name)
                            lstNestSw.Items.Add("")
                        End If
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    End If
                    swFeat = swFeat.GetNextFeature
                End While

            End If

            ' The referenced model name and configuration of the selected view are the key that
            ' later decides which views get linked to the new table.
            Dim viewModelName As String = swVie.GetReferencedModelName
            Dim viewConfig As String = swVie.ReferencedConfiguration

            If konfig = "Ansicht" Then viewConfig = swVie.ReferencedConfiguration

            Dim SheetformatName As String
            SheetformatName = swVie.Sheet.GetSheetFormatName
            Dim swTableAnchor As ITableAnchor
            swTableAnchor = swVie.Sheet.TableAnchor(swTableAnnotationType_e.swTableAnnotation_BillOfMaterials)
            Dim Pos As Object
            Pos = swTableAnchor.Position
            Dim Ri As Integer
            Dim sheetWidth As Double
            Dim sheetHeight As Double

            ' GetSize fills sheetWidth and sheetHeight by reference. These sizes scale the
            ' insertion point and also feed the anchor expressions.
            Ri = swVie.Sheet.GetSize(sheetWidth, sheetHeight)
            ' Default anchor point 0.01 inside the sheet's width and height, for example 0.41,
            ' 0.287 on a 0.42 by 0.297 sheet. It is kept unless both AnchorX and AnchorY parse.
            Dim TableR(1) As Double 'Weil ja Punkt
            TableR(0) = sheetWidth - 0.01
            TableR(1) = sheetHeight - 0.01

            ' "÷" is the start value of zeichX and zeichY, meaning no operator was found, so it is
            ' rejected in the input. The warning does not stop the method.
            If InStr(AnchorX, "÷") > 0 Or InStr(AnchorY, "÷") > 0 Then
                MessageBox.Show("AnchorX und AnchorY dürfen nicht '÷' enthalten!!!")
            End If
            Dim bolx As Boolean
            Dim boly As Boolean
            Dim intAX As Integer = 0
            Dim intAY As Integer = 0
            Dim zeichX As String = "÷"
            Dim zeichY As String = "÷"
            Dim AnchStrX As String()
            ' Each operator counts only if splitting on it gives exactly two parts. "Width-0.01"
            ' counts once for "-", while "a-b-c" gives three parts and is not counted at all.
            AnchStrX = Split(AnchorX, "-", -1)
            If AnchStrX.GetUpperBound(0) = 1 Then
                intAX = intAX + 1
                zeichX = "-"
                bolx = True
            End If
            AnchStrX = Split(AnchorX, "+", -1)
            If AnchStrX.GetUpperBound(0) = 1 Then
                intAX = intAX + 1
                zeichX = "+"
                bolx = True
            End If
            AnchStrX = Split(AnchorX, "*", -1)
            If AnchStrX.GetUpperBound(0) = 1 Then
                intAX = intAX + 1
                zeichX = "*"
                bolx = True
            End If
            ' Zero operators (an empty AnchorX included) or more than one both disable the X
            ' expression.
            If intAX <> 1 Then
                MessageBox.Show("AnchorX und AnchorY dürfen nicht zwei Operatoren enthalten!!!")
                bolx = False
            End If

            Dim AnchStrY As String()
            AnchStrY = Split(AnchorY, "-", -1)
            If AnchStrY.GetUpperBound(0) = 1 Then


                intAY = intAY + 1
                zeichY = "-"
                boly = True
            End If
            AnchStrY = Split(AnchorY, "+", -1)
            If AnchStrY.GetUpperBound(0) = 1 Then
                intAY = intAY + 1
                zeichY = "+"
                boly = True
            End If
            AnchStrY = Split(AnchorY, "*", -1)
            If AnchStrY.GetUpperBound(0) = 1 Then
                intAY = intAY + 1
                zeichY = "*"
                boly = True
            End If
            If intAY <> 1 Then
                MessageBox.Show("AnchorX und AnchorY dürfen nicht zwei Operatoren enthalten!!!")
                boly = False
            End If

            ' The anchor point is replaced only when both X and Y expressions have exactly one
            ' operator each.
            If bolx And boly Then

                Dim dXstr1 As Double
                Dim dXstr2 As Double
                Dim dYstr1 As Double
                Dim dYstr2 As Double

                Dim AnchStr As String()
                AnchStr = Split(AnchorX, zeichX, -1)

                ' The first operand is either the literal "Width" or a number, and the second must
                ' be a number. For example, "Width*0.5" on a 0.42 m sheet gives 0.21, and an
                ' operand that fails to parse counts as 0 after a message.
                If AnchStr(0) = "Width" Then
                    dXstr1 = sheetWidth
                Else
                    Try
                        dXstr1 = CDbl(Replace(AnchStr(0), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator))
                    Catch ex As Exception
                        MessageBox.Show("AnchorX 1 stimmt nicht!!!   " & vbCrLf & ex.Message)
                        dXstr1 = 0
                    End Try
                End If
                Try
                    dXstr2 = CDbl(Replace(AnchStr(1), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator))
                Catch ex As Exception
                    MessageBox.Show("AnchorX 2 stimmt nicht!!!   " & vbCrLf & ex.Message)
                    dXstr2 = 0
                End Try

                If zeichX = "-" Then TableR(0) = dXstr1 - dXstr2
                If zeichX = "+" Then TableR(0) = dXstr1 + dXstr2
                If zeichX = "*" Then TableR(0) = dXstr1 * dXstr2

                AnchStr = Split(AnchorY, zeichY, -1)
                ' The Y expression works the same way, with "Height" standing for the sheet
                ' height. For example, "Height-0.02" on a 0.297 m sheet gives 0.277.
                If AnchStr(0) = "Height" Then
                    dYstr1 = sheetHeight
                Else
                    Try
                        dYstr1 = CDbl(Replace(AnchStr(0), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator))
                    Catch ex As Exception
                        MessageBox.Show("AnchorY 1 stimmt nicht!!!   " & vbCrLf & ex.Message)
                        dYstr1 = 0
                    End Try
                End If
                Try
                    dYstr2 = CDbl(Replace(AnchStr(1), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator))
                Catch ex As Exception
                    MessageBox.Show("AnchorY 2 stimmt nicht!!!   " & vbCrLf & ex.Message)
                    dYstr2 = 0
                End Try

                If zeichY = "-" Then TableR(1) = dYstr1 - dYstr2
                If zeichY = "+" Then TableR(1) = dYstr1 + dYstr2
                If zeichY = "*" Then TableR(1) = dYstr1 * dYstr2

            End If

            Dim swBOMTableAnnotation As BomTableAnnotation
            Dim tableNam As String

            If Not IsNothing(swVie) Then

                ' Position options are fractions of the sheet size. The remaining parsed options
                ' are handed to InsertBomTable4 in this order.
                swBOMTableAnnotation = swVie.InsertBomTable4(AnchorPointUseBool, dDX * sheetWidth, dDY * sheetHeight, iAnchorT, iStueckTyp, viewConfig, TemplatePath, RevHidden, IntNumr, DetailedCutsBool)
                ' If insertion fails, the method exits with a log line, and any tables deleted
                ' above stay deleted.
                If IsNothing(swBOMTableAnnotation) Then
                    lstNestSw.Items.Add("Stückliste nicht eingefügt!")
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    Exit Sub
                End If

                Dim BuaTeilFeat As IBomFeature
                ' Assembly order and one-item display are set on the BOM feature after insertion,
                ' because InsertBomTable4 takes no arguments for them.
                BuaTeilFeat = swBOMTableAnnotation.BomFeature
                BuaTeilFeat.FollowAssemblyOrder2 = DrawAsmOrderBool
                BuaTeilFeat.DisplayAsOneItem = AsOneItemB

                ' The feature name is later passed to SetKeepLinkedToBOM to identify this table.
                tableNam = BuaTeilFeat.Name
                lstNestSw.Items.Add("Stückliste eingefügt:   " & tableNam)
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

                ' A rebuild is followed by reactivating the starting sheet through late binding.
                ' The results are stored but not checked.
                VariantPosBom = IswModel.EditRebuild3
                VariantPosBom = CObj(IswModel).ActivateSheet(eigSheet.GetName)

            Else
                lstNestSw.Items.Add("Kein view für Stückliste gefunden -  also Tschuss")
                lstNestSw.Items.Add("Stückliste nicht eingefügt!")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Exit Sub

            End If

            ' The anchored flag is switched off while the anchor type changes and then switched
            ' back on. Afterwards the sheet's BOM anchor is moved to TableR, so the table follows
            ' that point.
            If AnchorPointUseBool Then
                CObj(swBOMTableAnnotation).Anchored = False
                CObj(swBOMTableAnnotation).AnchorType = iAnchorT
                CObj(swBOMTableAnnotation).Anchored = True
                swTableAnchor.Position = TableR
            End If

            Dim sheetNames As Array
            sheetNames = IswDrawing.GetSheetNames()
            Dim intr As Integer
            ' Each visited sheet is activated, zoomed and rebuilt before its views are read.
            For intr = 0 To sheetNames.GetUpperBound(0)
                If Schnlesvbool Or sheetNames(intr) = eigSheetName Then
                    lstNestSw.Items.Add("  SheetName[" & CStr(intr) & "] = " & sheetNames(intr))
                    IswDrawing.ActivateSheet(sheetNames(intr))
                    CObj(IswDrawing).ViewZoomtofit2()
                    CObj(IswDrawing).EditRebuild3()
                    ' eigSheet now points to the sheet just activated so that GetViews reads its
                    ' views. eigSheetName still holds the starting sheet.
                    eigSheet = IswDrawing.GetCurrentSheet

                    If AllViewBool Then

                        Dim SheetViews As Object
                        lstNestSw.Items.Add("views:")
                        SheetViews = eigSheet.GetViews()
                        ' A sheet without views gives Nothing.
                        If SheetViews Is Nothing Then SheetViews = New Object() {}
                        For Each amod In SheetViews
                            swVie = amod
                            Dim eigmodelname As String = swVie.GetReferencedModelName
                            Dim eigconfig As String = swVie.ReferencedConfiguration
                            Dim eigViewSheet As ISheet
                            eigViewSheet = swVie.Sheet
                            ' Views whose names start with "*" are neither logged nor linked.
                            If Not Strings.Left(swVie.Name, 1) = "*" Then
                                lstNestSw.Items.Add("**************")
                                lstNestSw.Items.Add("eigSheet.GetName     " & eigViewSheet.GetName)
                                lstNestSw.Items.Add("    eigSheet.GetName     " & eigViewSheet.GetName & "    swView.Name     " & swVie.Name & "    swView.Typ     " & swVie.Type & "    Getname2     " & swVie.GetName2)
                                lstNestSw.Items.Add("swView.GetReferencedModelName     " & eigmodelname)
                                lstNestSw.Items.Add("wView.ReferencedConfiguration     " & eigconfig)
                                lstNestSw.Items.Add(swVie.GetDisplayMode2)
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                ' Only views showing the same model and configuration as the
                                ' selected view are linked to the table. A failed link is logged,
                                ' and the loop continues.
                                If eigmodelname = viewModelName And eigconfig = viewConfig Then
                                    If swVie.SetKeepLinkedToBOM(True, tableNam) Then
                                        lstNestSw.Items.Add("Tabelle:  '" & tableNam & " verknüft zu Ansicht: " & swVie.Name)
                                        lstNestSw.Items.Add("")
                                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                    Else
                                        lstNestSw.Items.Add("Tabelle:  '" & tableNam & " ***************** nicht verknüft zu Ansicht: ************ " & swVie.Name)
                                        lstNestSw.Items.Add("")
                                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                    End If

                                End If

                            End If
                        Next
                    End If


                End If
            Next

            ' The loop leaves the last visited sheet active, so the starting sheet is restored and
            ' the drawing rebuilt.
            IswDrawing.ActivateSheet(eigSheetName)
            IswModel.EditRebuild3()


            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

        Catch ex As Exception
            ' Any exception from parsing or the SolidWorks calls ends the method here with a log
            ' line. Changes already made, such as deletions or the insert, are kept.
            lstNestSw.Items.Add("StueckListeEin: ::::::::::::::::::::::::::::::  " & ex.Message)

        End Try

    End Sub

End Class
End Namespace
