' Reconfigures the current sheet of the active drawing from name/value option arrays. The options
' cover sheet name, size code, template file, how to step the sheet scale, and whether views are
' rescaled one by one or repositioned with the sheet. It reads the sheet's current properties and
' derives the new size and scale denominator from the change in size code. If asked, it first
' records each visible view's scale and its position as a fraction of the sheet size. The sheet is
' then written through several overlapping API calls, each in its own Try, rebuilt and read back,
' with every stage logged to lstNestSw.
Imports System.Data.OleDb
Imports System.Drawing.Text
Imports System.Data.SqlClient
Imports System.Data.SQLite

Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swpublished


Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The option arrays are parallel: ArrEnumName(i) names the setting whose value is
    ''' ArrEnumWert(i). Names are compared exactly, unknown names are ignored, and a repeated name
    ''' takes its last value. The literal 0~0 as template or sheet name means keep the current one.
    ''' </summary>
    Private Sub SheetSetup(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        Dim dblBreite As Double
        Dim dblHoehe As Double

        ' Only drawings are handled; other document types get a logged notice and return before
        ' CommandInProgress is touched.
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!! -------------------------------   ")
            Exit Sub
        End If
        Try
            ' Set for the whole run; the missing-template exit, the normal end and the outer Catch
            ' each clear it again.
            If Not swApp.CommandInProgress Then swApp.CommandInProgress = True
            IswDrawing = CType(IswModel, IDrawingDoc)
            Dim swSheet As ISheet = IswDrawing.GetCurrentSheet
            Dim strBlattName As String = ""
            ' Size and template size default to code 8 when the arrays don't supply them.
            Dim intSheetSize As String = 8
            Dim strVorlGrosse As String = 8
            Dim strVorlage As String = ""
            Dim strSetupMassst As String = ""
            Dim strSetupViewMassst As String = ""
            Dim strSetupBereich As String = ""
            Dim i As Integer
            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Blattname" Then
                    strBlattName = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Blatt Grosse" Then
                    intSheetSize = CType(ArrEnumWert(i), Integer)
                End If
                If ArrEnumName(i) = "Vorlage Grosse" Then
                    strVorlGrosse = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Blatt Vorlage" Then
                    strVorlage = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Blattmaßstab anpassen" Then
                    strSetupMassst = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Ansichtmaßstab anpassen" Then
                    strSetupViewMassst = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Bereich" Then
                    strSetupBereich = ArrEnumWert(i)
                End If
            Next
            ' The current template name replaces a 0~0 template value further down.
            Dim strVorlageAlt As String = swSheet.GetTemplateName
            ' A template path must name an existing file unless it is the keep-current marker 0~0;
            ' otherwise the run stops with a message before the sheet is changed.
            If Not System.IO.File.Exists(strVorlage) And strVorlage <> "0~0" Then
                MessageBox.Show("strVorlage existiert nicht!!!   " & strVorlage)
                If swApp.CommandInProgress Then swApp.CommandInProgress = False
                Exit Sub
            End If
            ' Each block tests the value left by the blocks above it. Inputs 0 to 5 are rewritten
            ' to codes 6 to 11, which no later test matches, so only one block ever fires.
            ' Example: input 0 gives 1.189 x 0.841 m and code 11. Any other input keeps its code
            ' and leaves width and height at 0; 100 takes the old ones below.
            If intSheetSize = 0 Then
                dblBreite = 1.189
                dblHoehe = 0.841
                intSheetSize = 11
                strVorlGrosse = 11
            End If
            If intSheetSize = 1 Then
                dblBreite = 0.841
                dblHoehe = 0.594
                intSheetSize = 10
                strVorlGrosse = 10
            End If
            If intSheetSize = 2 Then
                dblBreite = 0.594
                dblHoehe = 0.42
                intSheetSize = 9
                strVorlGrosse = 9
            End If
            If intSheetSize = 3 Then
                dblBreite = 0.42
                dblHoehe = 0.297
                intSheetSize = 8
                strVorlGrosse = 8
            End If
            If intSheetSize = 4 Then
                dblBreite = 0.297
                dblHoehe = 0.21
                intSheetSize = 6
                strVorlGrosse = 6
            End If
            If intSheetSize = 5 Then
                dblBreite = 0.21
                dblHoehe = 0.297
                intSheetSize = 7
                strVorlGrosse = 7
            End If
            ' The current name replaces a 0~0 sheet name further down.
            Dim strBlattNameAlt As String = swSheet.GetName

            ' Current sheet properties as the code reads them: 0 size code, 1 template size, 2 and
            ' 3 scale numerator and denominator, 5 and 6 width and height. These feed the scale
            ' step, the keep-current value 100 and the view position ratios.
            Dim vProps As Array = swSheet.GetProperties2
            Dim intBlattGrosseAlt As Integer
            Dim intVorlGrosseAlt As Integer
            Dim intScale1alt As Integer
            Dim intScale2alt As Integer
            Dim intScale3alt As Integer
            Dim dblWidthAlt As Double
            Dim dblHeightAlt As Double
            Dim intPropertiesAlt As Integer
            Dim balProperties As Boolean
            intBlattGrosseAlt = vProps(0)
            intVorlGrosseAlt = vProps(1)
            intScale1alt = vProps(2)
            intScale2alt = vProps(3)
            intScale3alt = vProps(4)
            dblWidthAlt = vProps(5)
            dblHeightAlt = vProps(6)
            intPropertiesAlt = vProps(7)
            balProperties = vProps(7)
            Dim strBlattCustPropView As String = swSheet.CustomPropertyView

            ' Logs the state before the change; selecting the last item scrolls the list to it.
            lstNestSw.Items.Add("*****")
            lstNestSw.Items.Add("strBlatNameAlt:     " & strBlattNameAlt)
            lstNestSw.Items.Add("intBlattGrosseAlt:  " & intBlattGrosseAlt)
            lstNestSw.Items.Add("intScale1alt:       " & intScale1alt)
            lstNestSw.Items.Add("intScale2alt:       " & intScale2alt)
            lstNestSw.Items.Add("strVorlageAlt:      " & strVorlageAlt)
            lstNestSw.Items.Add("dblWidthAlt:        " & dblWidthAlt)
            lstNestSw.Items.Add("dblHeightAlt:       " & dblHeightAlt)
            lstNestSw.Items.Add("strPrropView:       " & strBlattCustPropView)
            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            ' The numerator is passed on unchanged; only the denominator is ever stepped.
            Dim intScale1 As Integer
            Dim intScale2neu As Integer
            intScale1 = intScale1alt
            intScale2neu = intScale2alt

            ' 100 means "keep the current size", with its width and height. It is tested after the
            ' 0 to 5 mapping, so it survives that mapping.
            If intSheetSize = 100 Then intSheetSize = intBlattGrosseAlt : dblBreite = dblWidthAlt : dblHoehe = dblHeightAlt
            If strVorlGrosse = 100 Then strVorlGrosse = intVorlGrosseAlt
            ' Scale denominators in ascending order, held as strings but compared with and
            ' assigned to numbers.
            Dim dblScaleArr As Array = {"1", "2", "5", "10", "20", "50", "100", "200", "500"}
            Dim i1 As Integer
            ' The scale step is the change in size code. Example: old code 8 and input 0 (code 11)
            ' give -3, so a denominator of 10 (index 3) becomes index 0, giving 1:1. With 100 the
            ' codes match, the step is 0 and the scale stays.
            Dim zaehler As Integer = intBlattGrosseAlt - intSheetSize

            ' Picks i with table(i) <= denominator < table(i+1), so values between steps round
            ' down (25 gives index 4). A denominator of at least 500 gives the last index, one
            ' below 1 the first.
            If intScale2alt >= dblScaleArr(8) Then i1 = 8
            For i = 0 To 7
                If intScale2alt >= dblScaleArr(i) And intScale2alt < dblScaleArr(i + 1) Then
                    i1 = i
                    'neuen Maßstab suchen
                End If
            Next
            ' Vergr and Verkl replace the size-based step with one step down or up the table.
            If strSetupMassst = "Vergr" Then zaehler = -1
            If strSetupMassst = "Verkl" Then zaehler = 1
            ' Clamped to the table, so a step past 1 or 500 stops there.
            Dim i2 As Integer = i1 + zaehler
            If i2 < 0 Then i2 = 0
            If i2 > 8 Then i2 = 8
            intScale2neu = dblScaleArr(i2)

            Dim bolNew As Boolean = True
            ' False keeps the old denominator whatever the step was.
            If strSetupMassst = "False" Then intScale2neu = intScale2alt
            ' The 0~0 marker is resolved here, so the API calls below receive the current template
            ' and name rather than the marker.
            If strVorlage = "0~0" Then strVorlage = strVorlageAlt
            If strBlattName = "0~0" Then strBlattName = strBlattNameAlt

            ' Gates ReloadTemplate below; after the substitution above it is False only when the
            ' current sheet name is itself 0~0.
            If strBlattName = "0~0" Then bolNew = False

            Dim v As Integer
            Dim viewCount As Integer = 0
            Dim dimCounter As Integer = 0
            Dim bolRes As Boolean
            Dim vSheetViews As Object
            Dim ViewX As IView

            vSheetViews = swSheet.GetViews
            ' A sheet without views gives Nothing.
            If vSheetViews Is Nothing Then vSheetViews = New Object() {}
            Dim strViewName() As String            'View Name
            Dim strViewIdentifier(0) As String            'View Name
            Dim iDimType(0) As Integer
            Dim arrDimNameFsel(0) As String        'dimension names
            Dim dblScaleArr1(1) As Double
            Dim dblScale1Old(0) As Double
            Dim dblScale2Old(0) As Double
            Dim vPosition(1) As Double
            Dim dblPosXOld(0) As Double      'view position, x coordinate
            Dim dblPosYOld(0) As Double      'view position, y coordinate
            ' With True, each visible view's name, unique name, scale ratio and position are
            ' captured before the sheet changes, in arrays that share the index viewCount.
            If strSetupViewMassst = "True" Then
                For Each vSheetView As Object In vSheetViews
                    ViewX = CType(vSheetView, IView)
                    If ViewX.GetVisible() Then
                        ReDim Preserve strViewName(viewCount)
                        ReDim Preserve strViewIdentifier(viewCount)
                        ReDim Preserve dblScale1Old(viewCount)
                        ReDim Preserve dblScale2Old(viewCount)
                        ReDim Preserve dblPosXOld(viewCount)
                        ReDim Preserve dblPosYOld(viewCount)
                        strViewName(viewCount) = ViewX.GetName2
                        strViewIdentifier(viewCount) = ViewX.GetUniqueName
                        dblScaleArr1 = ViewX.ScaleRatio

                        dblScale1Old(viewCount) = dblScaleArr1(0)
                        dblScale2Old(viewCount) = dblScaleArr1(1)
                        vPosition = ViewX.Position
                        ' Position is stored relative to the old sheet size so it can be rescaled
                        ' later. Example: x = 0.21 on a 0.42 m wide sheet is stored as 0.5.
                        dblPosXOld(viewCount) = vPosition(0) / dblWidthAlt
                        dblPosYOld(viewCount) = vPosition(1) / dblHeightAlt
                        ' Dimension selection names and arrow sides go into one list across all
                        ' captured views, indexed by dimCounter rather than by view.
                        Dim Dimensions As Object = ViewX.GetDisplayDimensions
                        If Not Dimensions Is Nothing Then
                            For intDim As Integer = 0 To UBound(Dimensions)
                                Dim DimX As DisplayDimension = Dimensions(intDim)
                                ReDim Preserve arrDimNameFsel(dimCounter)
                                ReDim Preserve iDimType(dimCounter)
                                arrDimNameFsel(dimCounter) = DimX.GetNameForSelection()
                                iDimType(dimCounter) = DimX.ArrowSide
                                dimCounter = dimCounter + 1
                            Next
                        End If
                        viewCount = viewCount + 1   'Anzahl visible views
                    End If
                Next vSheetView
            End If
            ' Logs the values about to be applied.
            lstNestSw.Items.Add("*******")
            lstNestSw.Items.Add("strBlatName:     " & strBlattName)
            lstNestSw.Items.Add("intBlattGrosse:  " & intSheetSize)
            lstNestSw.Items.Add("intScale1:       " & intScale1)
            lstNestSw.Items.Add("intScale2alt:       " & intScale2neu)
            lstNestSw.Items.Add("strVorlage:      " & strVorlage)
            lstNestSw.Items.Add("dblWidth:" & dblBreite)
            lstNestSw.Items.Add("dblHeight:" & dblHoehe)
            lstNestSw.Items.Add("strPrropView:  " & strBlattCustPropView)
            Try
                ' This first call passes fixed codes 12 and 12 with the computed width and height;
                ' the next call repeats it with the computed size codes. Each call has its own Try
                ' so a failure is logged and the rest still run; the failure line shows the
                ' previous bolRes.
                bolRes = IswModel.SetupSheet5(strBlattName,
                                12, 12, intScale1, intScale2neu,
          True, strVorlage, dblBreite, dblHoehe, strBlattCustPropView, True
        )
                lstNestSw.Items.Add("bolRes  " & bolRes)
            Catch ex As Exception
                lstNestSw.Items.Add("SetupSheet ------------------------------  bolRes  " & bolRes)
            End Try
            Try
                bolRes = IswDrawing.SetupSheet5(
          strBlattName, intSheetSize, strVorlGrosse, intScale1, intScale2neu, True, strVorlage, dblBreite, dblHoehe, strBlattCustPropView, True)
                lstNestSw.Items.Add("bolRes  " & bolRes)
            Catch ex As Exception
                lstNestSw.Items.Add("SetupSheet ------------------------------  bolRes  " & bolRes)
            End Try
            lstNestSw.Items.Add("bolRes  " & bolRes)
            Try
                ' Writes the size code and dimensions directly on the sheet object.
                bolRes = swSheet.SetSize(intSheetSize, dblBreite, dblHoehe)
            Catch ex As Exception
                lstNestSw.Items.Add("SetSize ------------------------------  bolRes  " & bolRes)
            End Try
            Try
                ' Runs only while bolNew is True; the result is logged as returned, and the
                ' message reads 0 as success.
                If bolNew Then lstNestSw.Items.Add("ReloadTemplate (0-Success) = " & swSheet.ReloadTemplate(False))
            Catch ex As Exception
                lstNestSw.Items.Add("ReloadTemplate ------------------------------")
            End Try
            Try
                ' Writes size, template size and scale once more through the sheet's property
                ' setter.
                swSheet.SetProperties2(intSheetSize, strVorlGrosse, intScale1, intScale2neu, True, dblBreite, dblHoehe, True)
            Catch ex As Exception
                lstNestSw.Items.Add("SetProperties2 ------------------------------")
            End Try

            Try
                ' Switches to template editing and back to sheet editing, rebuilding in each mode;
                ' ending with EditSheet leaves the drawing in sheet editing.
                IswDrawing.Extension.ViewZoomtoSheet()
                IswDrawing.EditTemplate()
                IswDrawing.EditRebuild()
                IswModel.EditRebuild3
                IswDrawing.EditSheet()
                IswDrawing.Extension.ViewZoomtoSheet()
                IswDrawing.EditRebuild()
                IswModel.EditRebuild3
            Catch ex As Exception
                lstNestSw.Items.Add("EditTemplate ------------------------------")
            End Try
            Try
                IswModel.GraphicsRedraw2()
            Catch ex As Exception
                lstNestSw.Items.Add("GraphicsRedraw2 ------------------------------")
            End Try
            ' Reads the sheet back after all changes so the log shows what took effect, reusing
            ' the ...Alt variables.
            strVorlageAlt = swSheet.GetTemplateName
            strBlattNameAlt = swSheet.GetName
            vProps = swSheet.GetProperties2
            intBlattGrosseAlt = vProps(0)
            intVorlGrosseAlt = vProps(1)
            intScale1alt = vProps(2)
            intScale2alt = vProps(3)
            intScale3alt = vProps(4)
            dblWidthAlt = vProps(5)
            dblHeightAlt = vProps(6)
            intPropertiesAlt = vProps(7)
            balProperties = vProps(7)
            strBlattCustPropView = swSheet.CustomPropertyView

            lstNestSw.Items.Add("*******")
            lstNestSw.Items.Add("strBlatName New:     " & strBlattNameAlt)
            lstNestSw.Items.Add("intBlattGrosse New:  " & intBlattGrosseAlt)
            lstNestSw.Items.Add("intScale1 New:       " & intScale1alt)
            lstNestSw.Items.Add("intScale2 New:       " & intScale2alt)
            lstNestSw.Items.Add("strVorlage New:      " & strVorlageAlt)
            lstNestSw.Items.Add("dblWidthNew:         " & dblWidthAlt)
            lstNestSw.Items.Add("dblHeightNew:        " & dblHeightAlt)
            lstNestSw.Items.Add("strPrropView:  " & strBlattCustPropView)
            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            ' Fills dblWidthAlt and dblHeightAlt with the new sheet size, which the Blatt case
            ' multiplies by the stored ratios.
            swSheet.GetSize(dblWidthAlt, dblHeightAlt)

            ' Ansicht steps each view in ArrViews on its own, and Blatt restores the captured
            ' views on the resized sheet. Any other value leaves the views untouched.
            Select Case strSetupBereich
                Case "Ansicht"
                    lstNestSw.Items.Add("Views:  " & ArrViews.GetUpperBound(0))
                    For v = 0 To ArrViews.GetUpperBound(0)
                        lstNestSw.Items.Add("View.GetName2  " & ArrViews(v).GetName2)
                        dblScaleArr1 = ArrViews(v).ScaleRatio
                        ' Same lookup as for the sheet, but i1 is reset per view so one view's
                        ' index never carries into the next.
                        If dblScaleArr1(1) >= dblScaleArr(8) Then i1 = 8 Else i1 = 0
                        For iScale As Integer = 0 To 7
                            If dblScaleArr1(1) >= dblScaleArr(iScale) And dblScaleArr1(1) < dblScaleArr(iScale + 1) Then
                                i1 = iScale
                            End If
                        Next
                        ' Vergr and Verkl set a single step; otherwise zaehler keeps the step left
                        ' by the sheet-scale calculation.
                        If strSetupViewMassst = "Vergr" Then zaehler = -1
                        If strSetupViewMassst = "Verkl" Then zaehler = 1
                        i2 = i1 + zaehler
                        If i2 < 0 Then i2 = 0
                        If i2 > 8 Then i2 = 8
                        dblScaleArr1(1) = dblScaleArr(i2)
                        ' Only views with their own scale are changed; views that follow the sheet
                        ' or a parent view have their flags logged instead.
                        If ArrViews(v).UseSheetScale = 0 And ArrViews(v).UseParentScale = False Then
                            ArrViews(v).ScaleRatio = dblScaleArr1
                        Else
                            lstNestSw.Items.Add("Ansicht.UseParentScale = " & ArrViews(v).UseSheetScale & "    Ansicht.UseParentScale = " & ArrViews(v).UseParentScale)
                        End If
                    Next
                Case "Blatt"
                    For Each vSheetView As Object In vSheetViews
                        ViewX = CType(vSheetView, IView)
                        ' Matches each current view to its captured entry by unique name; views
                        ' hidden at capture time have no entry and stay as they are.
                        For iView As Integer = 0 To strViewIdentifier.GetUpperBound(0)
                            If ViewX.GetUniqueName = strViewIdentifier(iView) Then

                                lstNestSw.Items.Add("View.GetName2  " & ViewX.GetName2)
                                i2 = 0
                                ' The captured denominator drives the lookup, so the step starts
                                ' from the scale the view had before the sheet change.
                                intScale2alt = dblScale2Old(iView)
                                If intScale2alt >= dblScaleArr(8) Then i1 = 8 Else i1 = 0
                                For iScale As Integer = 0 To 7
                                    If intScale2alt >= dblScaleArr(iScale) And intScale2alt < dblScaleArr(iScale + 1) Then
                                        i1 = iScale
                                    End If
                                Next
                                ' With capture on, strSetupViewMassst is True, so neither test
                                ' fires and the view moves by the same zaehler as the sheet scale.
                                If strSetupViewMassst = "Vergr" Then zaehler = -1
                                If strSetupViewMassst = "Verkl" Then zaehler = 1
                                i2 = i1 + zaehler
                                If i2 < 0 Then i2 = 0
                                If i2 > 8 Then i2 = 8
                                intScale2neu = dblScaleArr(i2)

                                If strSetupViewMassst = "False" Then intScale2neu = intScale2alt

                                ' The captured numerator is paired with the new denominator.
                                dblScaleArr1(0) = dblScale1Old(iView)
                                dblScaleArr1(1) = intScale2neu
                                If ViewX.UseSheetScale = 0 And ViewX.UseParentScale = False Then
                                    ViewX.ScaleRatio = dblScaleArr1
                                Else
                                    lstNestSw.Items.Add("Ansicht.UseParentScale = " & ViewX.UseSheetScale & "    Ansicht.UseParentScale = " & ViewX.UseParentScale)
                                End If
                                ' Places the view at the same fraction of the new sheet it had on
                                ' the old one. Example: a stored 0.5 on a 0.841 m wide sheet puts
                                ' x at 0.4205.
                                vPosition(0) = dblPosXOld(iView) * dblWidthAlt
                                vPosition(1) = dblPosYOld(iView) * dblHeightAlt
                                ViewX.Position = vPosition
                            End If
                        Next

                    Next vSheetView

            End Select

            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

            If swApp.CommandInProgress Then swApp.CommandInProgress = False
        Catch ex As Exception
            ' Any unhandled failure clears CommandInProgress and is logged instead of being passed
            ' to the caller.
            If swApp.CommandInProgress Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("SheetSetup: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

End Class

End Namespace
