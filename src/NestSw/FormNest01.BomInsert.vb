' Inserts a bill-of-materials table into the active drawing from a list of named settings, then
' ties it to the drawing views that show the same model and configuration. StueckListeEin reads
' the settings by their German labels and requires the first selected object to be a drawing view,
' which supplies the model and configuration for the table. It can first delete every existing
' feature of type "BomFeat" and places the new table at a fraction of the sheet size. It can then
' re-anchor the table at a point computed from the AnchorX/AnchorY expressions. It then walks the
' current sheet, or every sheet, linking matching views to the table, and returns to the sheet it
' started on.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Namespace NestSw
Partial Public Class FormNest01
    Inherits Form

    ''' <summary>
    ''' ArrEnumName and ArrEnumWert are read as parallel arrays: ArrEnumWert must have an element at
    ''' every index of ArrEnumName.
    ''' </summary>
    Private Sub StueckListeEin(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ActivatedDoc(lstNestSw)
        If Not ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nur für SLDDRW !!!")
            Exit Sub
        End If
        Dim strAnchorNew As String = ""
        Dim strXNew As String = ""
        Dim strYNew As String = ""
        Dim strAnchorTypeNew As String = ""
        Dim strBomTypeNew As String = ""
        Dim strConfigurationNew As String = ""
        Dim strTblTemplateNew As String = ""
        Dim strHiddenNew As String = ""
        Dim strNumberingNew As String = ""
        Dim strIndentedNew As String = ""
        Dim strFollowAssyNew As String = ""
        Dim strUnitAsOneNew As String = ""
        Dim strDeleteExisTblNew As String = ""
        Dim strSheetNew As String = ""
        Dim strAnchorXNew As String = ""
        Dim strAnchorYNew As String = ""
        Dim strAllViewNew As String = ""
        Try
            ' Raised for the duration of the work and lowered again at the normal end, on the
            ' selection, template and insertion failures, and in the Catch.
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True
            ' Each name is compared against every label, so an unknown name is ignored and, for a
            ' repeated name, the last value wins. A label that never appears leaves its string
            ' empty.
            For xi As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(xi) = "Ankerpunkt verwenden" Then strAnchorNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Pos-X" Then strXNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Pos-Y" Then strYNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "AnchorType" Then strAnchorTypeNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Stückliste Type" Then strBomTypeNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Configuration" Then strConfigurationNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "TableTemplate" Then strTblTemplateNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Hidden" Then strHiddenNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Nummerierung" Then strNumberingNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Detaillierte Schnittliste" Then strIndentedNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Baugruppenanordnung folgen" Then strFollowAssyNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Als eine Positionsnummer anzeigen" Then strUnitAsOneNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Vorhandene Stückliste löschen" Then strDeleteExisTblNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Alle Ansichte" Then strAllViewNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "Bereich" Then strSheetNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "AnchorX" Then strAnchorXNew = ArrEnumWert(xi)
                If ArrEnumName(xi) = "AnchorY" Then strAnchorYNew = ArrEnumWert(xi)
            Next xi
            'SELECTION
            Dim swSelMgr As ISelectionMgr = IswModel.SelectionManager
            Dim SelTyp As Long
            ' Only the first selected object is checked. The count and type are written to the
            ' list box for the user.
            SelTyp = swSelMgr.GetSelectedObjectType3(1, -1)
            lstNestSw.Items.Add("swSelMgr.iGetSelectedObjectCount2:  " & swSelMgr.GetSelectedObjectCount2(-1))
            lstNestSw.Items.Add("SelTyp:  " & SelTyp)
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Dim swView As IView
            If SelTyp = swSelectType_e.swSelDRAWINGVIEWS Then
                swView = swSelMgr.GetSelectedObject(1)
            Else
                MessageBox.Show("Es muss ein Ansicht gewählt sein!!! ")
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Exit Sub
            End If

            ' The document was checked above to be a drawing, so it can be used through the
            ' drawing interface.
            IswDrawing = IswModel
            '_____________
            Dim useAnchor As Boolean               'Anchor (True/False)
            ' Each flag only changes on the exact text "True" or "False". Any other value keeps
            ' the declared default, which is False except for the all-views flag below.
            If strAnchorNew = "False" Then useAnchor = False
            If strAnchorNew = "True" Then useAnchor = True
            Dim PositionX As Double
            Dim PositionY As Double
            ' The "." is turned into the current culture's decimal mark before the implicit
            ' conversion, which follows that culture. Text that is not a number throws and ends up
            ' in the outer Catch.
            PositionX = Replace(strXNew, ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
            PositionY = Replace(strYNew, ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
            Dim AnchorType As Integer
            ' Implicit conversion: an empty or non-numeric AnchorType, like an empty "Stückliste
            ' Type" or "Nummerierung", throws and ends up in the outer Catch.
            AnchorType = strAnchorTypeNew
            Dim bomType As Integer
            bomType = strBomTypeNew

            Dim tableTemplateString As String
            tableTemplateString = strTblTemplateNew
            ' The template is taken as a file path and must exist on disk before anything in the
            ' drawing is changed.
            If Not IO.File.Exists(tableTemplateString) Then
                MessageBox.Show("StueckListeEin: Template existiert nicht!!!   " & tableTemplateString)
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Exit Sub
            End If
            Dim hiddenDb As Boolean = False
            If strHiddenNew = "False" Then hiddenDb = False
            If strHiddenNew = "True" Then hiddenDb = True
            Dim numberType As Integer
            numberType = strNumberingNew
            ' Bill-of-materials type 3 overrides whatever numbering was supplied.
            If bomType = 3 Then numberType = 3
            Dim includeHiddenComp As Boolean
            ' The "Detaillierte Schnittliste" value is passed as the last argument of
            ' InsertBomTable4.
            If strIndentedNew = "False" Then includeHiddenComp = False
            If strIndentedNew = "True" Then includeHiddenComp = True
            Dim varyAsSubassembliesCheck As Boolean
            If strFollowAssyNew = "False" Then varyAsSubassembliesCheck = False
            If strFollowAssyNew = "True" Then varyAsSubassembliesCheck = True
            Dim existingTableCheck As Boolean
            ' This "Als eine Positionsnummer anzeigen" value is applied after insertion as the
            ' table's DisplayAsOneItem setting.
            If strUnitAsOneNew = "False" Then existingTableCheck = False
            If strUnitAsOneNew = "True" Then existingTableCheck = True
            Dim deleteExisTblNew As Boolean
            If strDeleteExisTblNew = "False" Then deleteExisTblNew = False
            If strDeleteExisTblNew = "True" Then deleteExisTblNew = True
            ' Defaults to True, so views are linked unless "Alle Ansichte" is exactly "False".
            Dim stkAlleAnsichteNew As Boolean = True             ' Stückliste Alle Ansichte 
            If strAllViewNew = "False" Then stkAlleAnsichteNew = False
            If strAllViewNew = "True" Then stkAlleAnsichteNew = True


            ' "Dokument" processes every sheet in the final loop. "Blatt" or any other text limits
            ' it to the sheet that is current now.
            Dim sheetnameNew As Boolean
            If strSheetNew = "Blatt" Then sheetnameNew = False
            If strSheetNew = "Dokument" Then sheetnameNew = True
            Dim swSheet As ISheet
            ' The starting sheet and its name are kept so the method can return to it after the
            ' sheet loop has activated other sheets.
            swSheet = IswDrawing.GetCurrentSheet()
            Dim sheetname1 As String = swSheet.GetName
            ' Removes every feature of type "BomFeat" in the document, not only those on the
            ' current sheet.
            If deleteExisTblNew = True Then
                Dim bomFeature As IBomFeature
                Dim swFeature As IFeature
                swFeature = IswModel.FirstFeature
                While Not (swFeature Is Nothing)
                    If "BomFeat" = swFeature.GetTypeName Then
                        bomFeature = swFeature.GetSpecificFeature2
                        lstNestSw.Items.Add(bomFeature.Name)
                        IswModel.ClearSelection2(True)
                        ' The selection is cleared first, so the delete acts on this one table
                        ' only.
                        swFeature.Select2(True, 0)
                        If IswModel.Extension.DeleteSelection2(2) Then
                            lstNestSw.Items.Add("Stückliste gelöscht !!! " & swFeature.Name)
                            lstNestSw.Items.Add("")
                            ' Restarts the walk from the first feature after a deletion, so the
                            ' loop never steps on from a feature that has just been removed from
                            ' the tree. A table that was not deleted is stepped over.
                            swFeature = IswModel.FirstFeature
                        Else
                            lstNestSw.Items.Add("Stückliste nicht gelöscht !!! " & swFeature.Name)
                            lstNestSw.Items.Add("")
                        End If
                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    End If
                    swFeature = swFeature.GetNextFeature
                End While
            End If
            Dim vView As Object
            Dim views As Object
            Dim RfgModelName As String
            Dim compView As String
            ' The selected view's model and the configuration chosen here are the keys used later
            ' to pick which views get linked to the new table.
            compView = swView.GetReferencedModelName
            Dim viewConfigName As String = strConfigurationNew
            ' "Ansicht" means the selected view's own configuration. Any other text is passed on
            ' as a configuration name.
            If strConfigurationNew = "Ansicht" Then viewConfigName = swView.ReferencedConfiguration
            '....................................
            Dim SheetFormat As String
            SheetFormat = swView.Sheet.GetSheetFormatName
            Dim vBomTable As BomTableAnnotation
            Dim swTableAnchor1 As TableAnchor
            ' The anchor is taken from the view's sheet before insertion and is moved at the end
            ' only when the anchor setting is used.
            swTableAnchor1 = swView.Sheet.TableAnchor(2)
            Dim IPts As Object
            IPts = swTableAnchor1.Position
            Dim lsize As Integer
            Dim sizeW As Double
            Dim sizeH As Double
            ' The API gives sheet sizes in metres, so the default anchor point below is 10 mm in
            ' from the sheet's width and height.
            lsize = swView.Sheet.GetSize(sizeW, sizeH)
            Dim Position(1) As Double
            Position(0) = sizeW - 0.01
            Position(1) = sizeH - 0.01
            ' AnchorX / AnchorY auswerten
            Dim anchorXOk As Boolean
            Dim anchorYOk As Boolean
            ' "÷" serves as the "no operator found" marker, so a warning is shown if it appears in
            ' the input.
            If InStr(strAnchorXNew, "÷") > 0 Or InStr(strAnchorYNew, "÷") > 0 Then MessageBox.Show("AnchorX und AnchorY dürfen nicht '÷' enthalten!!!")
            Dim anzOpX As Integer = 0
            Dim anzOpY As Integer = 0
            Dim opX As String = "÷"
            Dim opY As String = "÷"
            Dim teileX() As String
            Dim teileY() As String
            ' An operator counts only if splitting on it gives exactly two parts. "Width-0.01"
            ' counts once for "-". "-0.01+Width" splits into two parts on both "-" and "+", so it
            ' counts twice. "Width-0.01-0.02" (three parts) and an empty text count zero.
            teileX = Split(strAnchorXNew, "-")
            If teileX.GetUpperBound(0) = 1 Then
                anzOpX += 1
                opX = "-"
                anchorXOk = True
            End If
            teileX = Split(strAnchorXNew, "+")
            If teileX.GetUpperBound(0) = 1 Then
                anzOpX += 1
                opX = "+"
                anchorXOk = True
            End If
            teileX = Split(strAnchorXNew, "*")
            If teileX.GetUpperBound(0) = 1 Then
                anzOpX += 1
                opX = "*"
                anchorXOk = True
            End If
            ' Any count other than one marks the expression as invalid, and the same message is
            ' shown when no operator is found.
            If Not anzOpX = 1 Then
                MessageBox.Show("AnchorX und AnchorY dürfen nicht zwei Operatoren enthalten!!!")
                anchorXOk = False
            End If
            teileY = Split(strAnchorYNew, "-")
            If teileY.GetUpperBound(0) = 1 Then
                anzOpY += 1
                opY = "-"
                anchorYOk = True
            End If
            teileY = Split(strAnchorYNew, "+")
            If teileY.GetUpperBound(0) = 1 Then
                anzOpY += 1
                opY = "+"
                anchorYOk = True
            End If
            teileY = Split(strAnchorYNew, "*")
            If teileY.GetUpperBound(0) = 1 Then
                anzOpY += 1
                opY = "*"
                anchorYOk = True
            End If
            If Not anzOpY = 1 Then
                MessageBox.Show("AnchorX und AnchorY dürfen nicht zwei Operatoren enthalten!!!")
                anchorYOk = False
            End If
            ' Both expressions must be valid. Otherwise Position keeps its default for both axes,
            ' even if one of them parsed.
            If anchorXOk And anchorYOk Then
                Dim wertX1 As Double
                Dim wertX2 As Double
                Dim wertY1 As Double
                Dim wertY2 As Double
                teileX = Split(strAnchorXNew, opX)
                ' Only the first part may be the word "Width", and the second part must be a
                ' number. A part that fails to convert is reported and counts as 0, and the
                ' calculation still goes on.
                If teileX(0) = "Width" Then
                    wertX1 = sizeW
                Else
                    Try
                        wertX1 = Replace(teileX(0), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                    Catch exX1 As Exception
                        MessageBox.Show("AnchorX 1 stimmt nicht!!!   " & vbCrLf & exX1.Message)
                        wertX1 = 0
                    End Try
                End If
                Try
                    wertX2 = Replace(teileX(1), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                Catch exX2 As Exception
                    MessageBox.Show("AnchorX 2 stimmt nicht!!!   " & vbCrLf & exX2.Message)
                    wertX2 = 0
                End Try
                ' For example, "Width-0.01" on a sheet 0.42 wide gives Position(0) = 0.42 - 0.01 =
                ' 0.41. "Width*0.5" gives 0.21.
                If opX = "-" Then Position(0) = wertX1 - wertX2
                If opX = "+" Then Position(0) = wertX1 + wertX2
                If opX = "*" Then Position(0) = wertX1 * wertX2
                teileY = Split(strAnchorYNew, opY)
                ' As on the X axis, only the first part may be the word "Height".
                If teileY(0) = "Height" Then
                    wertY1 = sizeH
                Else
                    Try
                        wertY1 = Replace(teileY(0), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                    Catch exY1 As Exception
                        MessageBox.Show("AnchorY 1 stimmt nicht!!!   " & vbCrLf & exY1.Message)
                        wertY1 = 0
                    End Try
                End If
                Try
                    wertY2 = Replace(teileY(1), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                Catch exY2 As Exception
                    MessageBox.Show("AnchorY 2 stimmt nicht!!!   " & vbCrLf & exY2.Message)
                    wertY2 = 0
                End Try
                If opY = "-" Then Position(1) = wertY1 - wertY2
                If opY = "+" Then Position(1) = wertY1 + wertY2
                If opY = "*" Then Position(1) = wertY1 * wertY2
            End If
            Dim bomFeat As IBomFeature
            Dim BomNameString As String
            If Not IsNothing(swView) Then
                ' Pos-X and Pos-Y are fractions of the sheet size. For example, Pos-X "0.5" on a
                ' sheet 0.42 wide places the table at x = 0.21.
                vBomTable = swView.InsertBomTable4(useAnchor, (PositionX * sizeW), (PositionY * sizeH), AnchorType, bomType, viewConfigName, tableTemplateString, hiddenDb, numberType, includeHiddenComp)
                ' A Nothing result means the table was not created. The method logs this and
                ' leaves, so no later step refers to a table that does not exist.
                If IsNothing(vBomTable) Then
                    lstNestSw.Items.Add("Stückliste nicht eingefügt!")
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                    Exit Sub
                End If
                bomFeat = vBomTable.BomFeature
                ' These two settings are not parameters of InsertBomTable4, so they are set on the
                ' new table's feature. Its name is kept for linking views below.
                bomFeat.FollowAssemblyOrder2 = varyAsSubassembliesCheck
                bomFeat.DisplayAsOneItem = existingTableCheck
                BomNameString = bomFeat.Name
                lstNestSw.Items.Add("Stückliste eingefügt:   " & BomNameString)
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Dim boolstatus As Boolean
                ' Rebuilds and then reactivates the sheet that was current at the start.
                boolstatus = IswModel.EditRebuild3
                boolstatus = IswModel.ActivateSheet(swSheet.GetName)
            Else
                lstNestSw.Items.Add("Kein view für Stückliste gefunden -  also Tschuss")
                lstNestSw.Items.Add("Stückliste nicht eingefügt!")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Exit Sub
            End If
            ' Anchoring is switched off while the type is changed and then on again, so the table
            ' attaches to the sheet's table anchor. That anchor is then moved to Position,
            ' computed from AnchorX/AnchorY or left at its default.
            If useAnchor = True Then
                ' - Anchor
                vBomTable.Anchored = False
                vBomTable.AnchorType = AnchorType
                vBomTable.Anchored = True
                swTableAnchor1.Position = Position
            End If
            ' Each sheet in scope is activated, zoomed to fit and rebuilt before its views are
            ' read.
            Dim sheetList As Array = IswDrawing.GetSheetNames
            For frmanchor As Integer = 0 To sheetList.GetUpperBound(0)
                If sheetnameNew Or sheetList(frmanchor) = sheetname1 Then
                    lstNestSw.Items.Add("  SheetName[" & frmanchor & "] = " & sheetList(frmanchor))
                    IswDrawing.ActivateSheet(sheetList(frmanchor))
                    IswDrawing.ViewZoomtofit2()
                    IswDrawing.EditRebuild3()
                    swSheet = IswDrawing.GetCurrentSheet()
                    'Stückliste Alle Ansichte Anfang
                    If stkAlleAnsichteNew Then
                        lstNestSw.Items.Add("views:")
                        Dim eigView As IView
                        views = swSheet.GetViews
                        ' A sheet without views gives Nothing.
                        If views Is Nothing Then views = New Object() {}
                        For Each vView In views
                            eigView = vView
                            RfgModelName = eigView.GetReferencedModelName
                            Dim eigConfigName As String = eigView.ReferencedConfiguration
                            Dim eigSheet As ISheet
                            eigSheet = eigView.Sheet
                            ' Views whose name starts with "*" are skipped, with no logging or
                            ' linking.
                            If "*" <> Strings.Left(eigView.Name, 1) Then
                                lstNestSw.Items.Add("**************")
                                lstNestSw.Items.Add("eigSheet.GetName     " & eigSheet.GetName)
                                lstNestSw.Items.Add("    eigSheet.GetName     " & eigSheet.GetName & "    swView.Name     " & eigView.Name & "    swView.Typ     " & eigView.Type & "    Getname2     " & eigView.GetName2)
                                lstNestSw.Items.Add("swView.GetReferencedModelName     " & RfgModelName)
                                lstNestSw.Items.Add("wView.ReferencedConfiguration     " & eigConfigName)
                                lstNestSw.Items.Add(eigView.GetDisplayMode2)
                                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                ' A view is linked only if it shows the same model as the selected
                                ' view and the configuration chosen above. With a fixed
                                ' configuration name, the selected view itself may therefore not
                                ' match.
                                If RfgModelName = compView And eigConfigName = viewConfigName Then
                                    If eigView.SetKeepLinkedToBOM(True, BomNameString) Then
                                        lstNestSw.Items.Add("Tabelle:  '" & BomNameString & " verknüft zu Ansicht: " & eigView.Name)
                                        lstNestSw.Items.Add("")
                                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                    Else
                                        lstNestSw.Items.Add("Tabelle:  '" & BomNameString & " ***************** nicht verknüft zu Ansicht: ************ " & eigView.Name)
                                        lstNestSw.Items.Add("")
                                        lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                                    End If
                                End If
                            End If
                        Next vView
                    End If
                    'Stückliste Alle Ansichte Ende
                End If
            Next frmanchor
            ' The loop leaves the last processed sheet active, so the starting sheet is activated
            ' again and the document rebuilt.
            IswDrawing.ActivateSheet(sheetname1)
            IswModel.EditRebuild3()
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
        Catch ex As Exception
            ' Any exception, including failed conversions of the settings, lowers
            ' CommandInProgress and is only logged to the list box. Changes made before the
            ' failure, such as deleted tables, stay in the drawing.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("StueckListeEin: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

End Class
End Namespace
