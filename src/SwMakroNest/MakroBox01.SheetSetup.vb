' Changes the active drawing's current sheet to a new paper size, template and name, and can then
' rescale its views to match. Options arrive as name/value pairs. A size choice becomes ISO paper
' dimensions plus a size code, and a new sheet scale denominator is found by stepping along a
' fixed 1-2-5 series. If view scaling is on, every visible view's scale and relative position is
' recorded before the sheet changes. The sheet is then applied through several API calls, each in
' its own Try so one failure is only logged, and the result is logged to lstNestSw before views
' are rescaled according to the "Bereich" option.
Imports System.IO
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits Form

    ''' <summary>
    ''' ArrEnumName and ArrEnumWert are parallel arrays: the value for the option named at index x
    ''' sits at index x of ArrEnumWert, which must therefore be at least as long as ArrEnumName.
    ''' </summary>
    Private Sub SheetSetup(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        'ArrEnumName  = Variante oder Einstellungs asname
        'ArrEnumWert  = Einstellungswert oder Variente
        'ArrEnumbol   = Einstellungs name, welcher nicht Standartmässig respektiert weden soll

        Dim View As SolidWorks.Interop.sldworks.IView
        Dim varAnnot As Object
        Dim varView As Object

        ' Sheet properties
        Dim arrBlattEigenschaften As Array
        Dim ArrSheet As ISheet

        Dim bolBefehlsAusfuerung As Boolean
        Dim bolRes As Boolean
        Dim dblLangeX As Double      ' Paper size
        Dim dblLangeY As Double

        Dim PaperSizeAlt As Integer
        Dim TemplateSizeAlt As Integer
        Dim FirstAngleAlt As Integer
        Dim TemplateTypeAlt As Integer
        Dim ISOdinAlt As Boolean
        Dim dblTempLangeXAlt As Double
        Dim dblTempLangeYAlt As Double
        Dim StrCustomPropertyViewAlt As String

        Dim nameTemplate As String   ' Template used
        Dim nameVorlage As String
        Dim nameBlatt As String

        Dim NameBlattAlt As String

        Dim NummerBlattGrosse As String
        Dim NummerTemplateGrosse As String

        Dim ScaleRatioZahler As String
        Dim ScaleRatioZahlerTempl As Integer
        Dim ScaleRatioNennerTmpl As Integer

        Dim ScaleRatioZahlerTemplAlt As Integer
        Dim ScaleRatioNennerTmplAlt As Integer
        Dim ScaleRatioZahlerTemplIndexAlt As Integer
        Dim DiffVarientAspect As Integer
        Dim denPaperSizes As Array

        Dim StrBereich As String

        Dim intAnsichtMasstab As String
        Dim intindex As Integer

        Dim Displaydimensions As Object
        Dim DisplaydimensionsSingle As SolidWorks.Interop.sldworks.DisplayDimension

        Dim ArrPosition() As Double

        Dim ArrScaleRatioAlt() As Double
        Dim ArrScaleRatioNennerAlt() As Double
        Dim ArrScaleRatio() As Double

        Dim ArrPositionX() As Double
        Dim ArrPositionY() As Double

        Dim dblScaleDecimal As Double

        Dim arrnameView() As String
        Dim arruniquenameView() As String

        Dim arrnameDimView() As String
        Dim arrSpalntenDimView() As Integer

        Dim IndexDimView As Integer

        Dim indexangle As Integer


        ' All later calls need a drawing, so for any other document type the method only logs and
        ' returns without touching the document.
        If Not (ActDocTyp = swDocumentTypes_e.swDocDRAWING) Then
            lstNestSw.Items.Add("Nur für SLDDRW !!! -------------------------------   ")
            Exit Sub
        End If
        Try
            ' Treats the active model as the drawing interface, which the document-type check
            ' above allows.
            IswDrawing = IswModel
            ArrSheet = IswDrawing.GetCurrentSheet()
            nameBlatt = ""
            ' Defaults when an option is missing: size code 8 for paper and template. No width or
            ' height is set, so both stay 0 unless a size choice from 0 to 5 or 100 is given.
            NummerBlattGrosse = 8
            NummerTemplateGrosse = 8
            nameVorlage = ""
            ScaleRatioZahler = ""
            intAnsichtMasstab = ""
            StrBereich = ""
            Dim x As Integer
            ' Unknown option names are ignored, and if a name appears twice the later value wins,
            ' because each test simply overwrites.
            For x = 0 To ArrEnumName.GetUpperBound(0)

                If ArrEnumName(x) = "Blattname" Then nameBlatt = ArrEnumWert(x)
                If ArrEnumName(x) = "Blatt Grosse" Then NummerBlattGrosse = CInt(ArrEnumWert(x))
                If ArrEnumName(x) = "Vorlage Grosse" Then NummerTemplateGrosse = ArrEnumWert(x)
                If ArrEnumName(x) = "Blatt Vorlage" Then nameVorlage = ArrEnumWert(x)
                ' "Vergr" and "Verkl" force one scale step, "False" keeps the old denominator; any
                ' other value lets the paper size change decide the step.
                If ArrEnumName(x) = "Blattmaßstab anpassen" Then ScaleRatioZahler = ArrEnumWert(x)
                ' "True" turns on the view snapshot below; "Vergr" and "Verkl" are read when
                ' rescaling views, and "False" only in the "Blatt" branch.
                If ArrEnumName(x) = "Ansichtmaßstab anpassen" Then intAnsichtMasstab = ArrEnumWert(x)
                ' "Ansicht" or "Blatt" selects the rescale branch at the end; any other value
                ' leaves views untouched.
                If ArrEnumName(x) = "Bereich" Then StrBereich = ArrEnumWert(x) '   Ansicht / Blatt
            Next

            nameTemplate = ArrSheet.GetTemplateName()
            ' "0~0" means keep the current template; any other value must name an existing file,
            ' or the method shows a message and stops before changing anything.
            If (Not File.Exists(nameVorlage)) And (Not (nameVorlage = "0~0")) Then
                MessageBox.Show("strVorlage existiert nicht!!!   " + nameVorlage)
                Exit Sub
            End If

            '  Blattgrösse
            If NummerBlattGrosse = 0 Then
                ' Choices 0 to 5 map to ISO 216 sizes A0, A1, A2, A3 and A4 landscape, then A4
                ' portrait, in metres, each with one size code used for both paper and template.
                ' The mapped codes run from 6 to 11, so no later test in this chain matches a
                ' second time.
                dblLangeX = 1.189
                dblLangeY = 0.841
                NummerBlattGrosse = 11
                NummerTemplateGrosse = 11
            End If

            If NummerBlattGrosse = 1 Then
                dblLangeX = 0.841
                dblLangeY = 0.594
                NummerBlattGrosse = 10
                NummerTemplateGrosse = 10
            End If

            If NummerBlattGrosse = 2 Then
                dblLangeX = 0.594
                dblLangeY = 0.42
                NummerBlattGrosse = 9
                NummerTemplateGrosse = 9
            End If

            If NummerBlattGrosse = 3 Then
                dblLangeX = 0.42
                dblLangeY = 0.297
                NummerBlattGrosse = 8
                NummerTemplateGrosse = 8
            End If

            If NummerBlattGrosse = 4 Then
                dblLangeX = 0.297
                dblLangeY = 0.21
                NummerBlattGrosse = 6
                NummerTemplateGrosse = 6
            End If


            If NummerBlattGrosse = 5 Then
                dblLangeX = 0.21
                dblLangeY = 0.297
                NummerBlattGrosse = 7
                NummerTemplateGrosse = 7
            End If
            'Old Sheet Properties
            NameBlattAlt = ArrSheet.GetName()
            ' Snapshot of the sheet before the change: indexes 0 to 3 hold paper code, template
            ' code, and scale numerator and denominator; 5 and 6 hold the width and height that
            ' view positions are measured against.
            arrBlattEigenschaften = ArrSheet.GetProperties2()

            PaperSizeAlt = arrBlattEigenschaften(0)


            TemplateSizeAlt = arrBlattEigenschaften(1)
            ScaleRatioZahlerTemplAlt = arrBlattEigenschaften(2)
            ScaleRatioNennerTmplAlt = arrBlattEigenschaften(3)
            FirstAngleAlt = arrBlattEigenschaften(4)
            dblTempLangeXAlt = arrBlattEigenschaften(5)
            dblTempLangeYAlt = arrBlattEigenschaften(6)

            TemplateTypeAlt = arrBlattEigenschaften(7)
            ISOdinAlt = arrBlattEigenschaften(7)
            StrCustomPropertyViewAlt = ArrSheet.CustomPropertyView


            lstNestSw.Items.Add("*****")
            lstNestSw.Items.Add("strBlatNameAlt:     " + NameBlattAlt)
            lstNestSw.Items.Add("intBlattGrosseAlt:  " + CStr(PaperSizeAlt))
            lstNestSw.Items.Add("intScale1alt:       " + CStr(ScaleRatioZahlerTemplAlt))
            lstNestSw.Items.Add("intScale2alt:       " + CStr(ScaleRatioNennerTmplAlt))
            lstNestSw.Items.Add("strVorlageAlt:      " + nameTemplate)
            lstNestSw.Items.Add("dblWidthAlt:        " + CStr(dblTempLangeXAlt))
            lstNestSw.Items.Add("dblHeightAlt:       " + CStr(dblTempLangeYAlt))
            lstNestSw.Items.Add("strPrropView:       " + StrCustomPropertyViewAlt)

            lstNestSw.Items.Add("  ")
            ' Selecting the last entry scrolls the list to the newest output.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            ' The scale numerator always stays as on the old sheet; only the denominator is
            ' recalculated.
            ScaleRatioZahlerTempl = ScaleRatioZahlerTemplAlt
            ScaleRatioNennerTmpl = ScaleRatioNennerTmplAlt
            ' 100 keeps the current paper or template size code; the paper keeps its size too.
            If NummerBlattGrosse = 100 Then
                NummerBlattGrosse = PaperSizeAlt
                dblLangeX = dblTempLangeXAlt
                dblLangeY = dblTempLangeYAlt
            End If

            If NummerTemplateGrosse = 100 Then
                NummerTemplateGrosse = TemplateSizeAlt
            End If

            ' Standard scale denominators from 1:1 to 1:500, kept as strings and converted
            ' implicitly wherever they are compared with or assigned to numbers.
            denPaperSizes = {"1", "2", "5", "10", "20", "50", "100", "200", "500"}

            ' Worked example: going from old code 8 (A3) to new code 6 (A4 landscape) gives +2. A
            ' denominator of 10 sits at index 3, so the new one is index 5, "50". A larger paper
            ' gives a negative step, and size 100 gives 0.
            DiffVarientAspect = PaperSizeAlt - NummerBlattGrosse

            ' Finds the index x where denPaperSizes(x) <= denominator < denPaperSizes(x + 1); the
            ' strings are compared as numbers. A denominator of 30 gives index 4. One of 500 and
            ' more gives the last index, one below 1 the first.
            If ScaleRatioNennerTmplAlt >= denPaperSizes(8) Then intindex = 8 Else intindex = 0
            For x = 0 To 7
                If (ScaleRatioNennerTmplAlt >= denPaperSizes(x)) And (ScaleRatioNennerTmplAlt < denPaperSizes(x + 1)) Then
                    intindex = x
                End If
            Next


            ' These options replace the paper-based step with exactly one step: "Vergr" toward a
            ' smaller denominator, "Verkl" toward a larger one. Clamping keeps the index between 0
            ' and 8, so 1:1 and 1:500 are the limits.
            If ScaleRatioZahler = "Vergr" Then DiffVarientAspect = -1
            If ScaleRatioZahler = "Verkl" Then DiffVarientAspect = 1
            ScaleRatioZahlerTemplIndexAlt = intindex + DiffVarientAspect
            If ScaleRatioZahlerTemplIndexAlt < 0 Then ScaleRatioZahlerTemplIndexAlt = 0
            If ScaleRatioZahlerTemplIndexAlt > 8 Then ScaleRatioZahlerTemplIndexAlt = 8


            ScaleRatioNennerTmpl = denPaperSizes(ScaleRatioZahlerTemplIndexAlt)

            bolBefehlsAusfuerung = True

            ' Keeps the exact old denominator even when it is not in the series, so 1:25 stays
            ' 1:25.
            If ScaleRatioZahler = "False" Then
                ScaleRatioNennerTmpl = ScaleRatioNennerTmplAlt
            End If

            ' "0~0" for template or name means reuse the current sheet's value.
            If nameVorlage = "0~0" Then nameVorlage = nameTemplate
            If nameBlatt = "0~0" Then nameBlatt = NameBlattAlt
            ' After the substitution above, this holds only when the current sheet is itself named
            ' "0~0"; in that case ReloadTemplate is skipped.
            If nameBlatt = "0~0" Then
                bolBefehlsAusfuerung = False
            End If


            indexangle = 0
            IndexDimView = 0

            ' These view objects are captured before the sheet changes and are walked again in the
            ' "Blatt" branch.
            varAnnot = ArrSheet.GetViews()
            ' A sheet without views gives Nothing.
            If varAnnot Is Nothing Then varAnnot = New Object() {}
            ' The seed sizes give the name arrays one slot, so the "Blatt" loop has a valid bound
            ' even with no snapshot, and give ArrScaleRatio and ArrPosition two slots, because
            ' that branch writes indexes 0 and 1.
            ReDim arruniquenameView(0)
            ReDim arrnameDimView(0)
            ReDim arrSpalntenDimView(0)

            ReDim ArrScaleRatio(1)
            ReDim ArrScaleRatioAlt(0)
            ReDim ArrScaleRatioNennerAlt(0)

            ReDim ArrPosition(1)
            ReDim ArrPositionX(0)
            ReDim ArrPositionY(0)

            ' Hidden views are skipped, and indexangle counts only captured views, so every
            ' snapshot array stays dense and index-aligned with arruniquenameView.
            If (intAnsichtMasstab = "True") Then
                For Each varView In varAnnot
                    View = varView
                    If (View.GetVisible()) Then

                        ReDim Preserve arrnameView(indexangle)
                        ReDim Preserve arruniquenameView(indexangle)
                        ReDim Preserve ArrScaleRatioAlt(indexangle)
                        ReDim Preserve ArrScaleRatioNennerAlt(indexangle)
                        ReDim Preserve ArrPositionX(indexangle)
                        ReDim Preserve ArrPositionY(indexangle)

                        arrnameView(indexangle) = View.GetName2()
                        arruniquenameView(indexangle) = View.GetUniqueName
                        ArrScaleRatio = View.ScaleRatio
                        dblScaleDecimal = View.ScaleDecimal
                        ArrScaleRatioAlt(indexangle) = ArrScaleRatio(0)
                        ArrScaleRatioNennerAlt(indexangle) = ArrScaleRatio(1)
                        ArrPosition = View.Position
                        ' Positions are stored as fractions of the old sheet size. For example, x
                        ' = 0.21 on a 0.42 m wide sheet becomes 0.5, which the "Blatt" branch
                        ' later places at 0.1485 on a 0.297 m sheet.
                        ArrPositionX(indexangle) = ArrPosition(0) / dblTempLangeXAlt
                        ArrPositionY(indexangle) = ArrPosition(1) / dblTempLangeYAlt

                        Displaydimensions = View.GetDisplayDimensions()

                        If Not (Displaydimensions Is Nothing) Then
                            ' Dimension names and arrow sides from all captured views go into one
                            ' flat list, with IndexDimView counting across views.
                            For i As Integer = 0 To UBound(Displaydimensions) Step 1
                                DisplaydimensionsSingle = Displaydimensions(i)
                                ReDim Preserve arrnameDimView(IndexDimView)
                                ReDim Preserve arrSpalntenDimView(IndexDimView)
                                arrnameDimView(IndexDimView) = DisplaydimensionsSingle.GetNameForSelection
                                arrSpalntenDimView(IndexDimView) = DisplaydimensionsSingle.ArrowSide
                                IndexDimView = IndexDimView + 1
                            Next
                        End If

                        indexangle = indexangle + 1
                    End If
                Next
            End If



            lstNestSw.Items.Add("*******")
            lstNestSw.Items.Add("strBlatName:     " + nameBlatt)
            lstNestSw.Items.Add("intBlattGrosse:  " + CStr(NummerBlattGrosse))
            lstNestSw.Items.Add("intScale1:       " + CStr(ScaleRatioZahlerTempl))
            lstNestSw.Items.Add("intScale2alt:       " + CStr(ScaleRatioNennerTmpl))
            lstNestSw.Items.Add("strVorlage:      " + nameVorlage)
            lstNestSw.Items.Add("dblWidth:" + CStr(dblLangeX))
            lstNestSw.Items.Add("dblHeight:" + CStr(dblLangeY))
            lstNestSw.Items.Add("strPrropView:  " + StrCustomPropertyViewAlt)
            Try

                ' The first SetupSheet5 call is late bound on IswModel and uses size code 12 for
                ' paper and template with the explicit width and height. The second call then
                ' applies the mapped codes. Both pass the old numerator and the new denominator,
                ' and a failure logs the bolRes left from before.
                bolRes = CObj(IswModel).SetupSheet5(nameBlatt, 12, 12, ScaleRatioZahlerTempl, ScaleRatioNennerTmpl, True, nameVorlage, dblLangeX, dblLangeY, StrCustomPropertyViewAlt, True)
                lstNestSw.Items.Add("bolRes  " + CStr(bolRes))
            Catch ex As Exception
                lstNestSw.Items.Add("SetupSheet ------------------------------  bolRes  " + CStr(bolRes))
            End Try

            Try
                bolRes = IswDrawing.SetupSheet5(nameBlatt, NummerBlattGrosse, NummerTemplateGrosse, ScaleRatioZahlerTempl, ScaleRatioNennerTmpl, True, nameVorlage, dblLangeX, dblLangeY, StrCustomPropertyViewAlt, True)
                lstNestSw.Items.Add("bolRes  " + CStr(bolRes))
            Catch ex As Exception
                lstNestSw.Items.Add("SetupSheet ------------------------------  bolRes  " + CStr(bolRes))
            End Try

            lstNestSw.Items.Add("bolRes  " + CStr(bolRes))

            Try
                ' Resizes the sheet object directly with the same code and dimensions.
                bolRes = ArrSheet.SetSize(NummerBlattGrosse, dblLangeX, dblLangeY)
            Catch ex As Exception
                lstNestSw.Items.Add("SetSize ------------------------------  bolRes  " + CStr(bolRes))
            End Try


            Try
                If bolBefehlsAusfuerung Then
                    ' ReloadTemplate runs only when bolBefehlsAusfuerung is set; its return code
                    ' is logged.
                    lstNestSw.Items.Add("ReloadTemplate (0-Success) = " + CStr(ArrSheet.ReloadTemplate(False)))
                End If
            Catch ex As Exception
                lstNestSw.Items.Add("ReloadTemplate ------------------------------")
            End Try
            Try
                ' Writes size codes and scale once more through the sheet's own properties.
                ArrSheet.SetProperties2(NummerBlattGrosse, NummerTemplateGrosse, ScaleRatioZahlerTempl, ScaleRatioNennerTmpl, True, dblLangeX, dblLangeY, True)
            Catch ex As Exception
                lstNestSw.Items.Add("SetProperties2 ------------------------------")
            End Try


            Try

                ' Switches into template editing and back to sheet editing, rebuilding and zooming
                ' in each mode, so the reloaded template and new size are shown.
                CObj(IswDrawing).Extension.ViewZoomtoSheet()
                IswDrawing.EditTemplate()
                IswDrawing.EditRebuild()
                IswModel.EditRebuild3()
                IswDrawing.EditSheet()
                CObj(IswDrawing).Extension.ViewZoomtoSheet()
                IswDrawing.EditRebuild()
                IswModel.EditRebuild3()
            Catch ex As Exception
                lstNestSw.Items.Add("EditTemplate ------------------------------")
            End Try

            Try
                IswModel.GraphicsRedraw2()
            Catch ex As Exception
                lstNestSw.Items.Add("GraphicsRedraw2 ------------------------------")
            End Try


            ' Rereads the sheet after the update; the variables ending in Alt now hold the new
            ' values for the log.
            nameTemplate = ArrSheet.GetTemplateName()
            NameBlattAlt = ArrSheet.GetName()
            arrBlattEigenschaften = ArrSheet.GetProperties2()

            PaperSizeAlt = arrBlattEigenschaften(0)


            TemplateSizeAlt = arrBlattEigenschaften(1)
            ScaleRatioZahlerTemplAlt = arrBlattEigenschaften(2)
            ScaleRatioNennerTmplAlt = arrBlattEigenschaften(3)
            FirstAngleAlt = arrBlattEigenschaften(4)
            dblTempLangeXAlt = arrBlattEigenschaften(5)
            dblTempLangeYAlt = arrBlattEigenschaften(6)

            TemplateTypeAlt = arrBlattEigenschaften(7)
            ISOdinAlt = arrBlattEigenschaften(7)
            StrCustomPropertyViewAlt = ArrSheet.CustomPropertyView

            lstNestSw.Items.Add("*******")
            lstNestSw.Items.Add("strBlatName New:     " + NameBlattAlt)
            lstNestSw.Items.Add("intBlattGrosse New:  " + CStr(PaperSizeAlt))
            lstNestSw.Items.Add("intScale1 New:       " + CStr(ScaleRatioZahlerTemplAlt))
            lstNestSw.Items.Add("intScale2 New:       " + CStr(ScaleRatioNennerTmplAlt))
            lstNestSw.Items.Add("strVorlage New:      " + nameTemplate)

            lstNestSw.Items.Add("dblWidthNew:         " + CStr(dblTempLangeXAlt))
            lstNestSw.Items.Add("dblHeightNew:        " + CStr(dblTempLangeYAlt))

            lstNestSw.Items.Add("strPrropView:  " + StrCustomPropertyViewAlt)
            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            ' Sets the reference width and height to the new sheet size, which the "Blatt" branch
            ' uses to turn stored fractions back into positions.
            ArrSheet.GetSize(dblTempLangeXAlt, dblTempLangeYAlt)
            '  Masstab anpassen
            Select Case StrBereich
                ' Rescales each view in ArrViews from its current denominator, using the
                ' paper-based or sheet-option step from above unless "Vergr" or "Verkl" overrides
                ' it; view positions are not changed here.
                Case "Ansicht"

                    ' Logs the upper bound, which is one less than the number of views.
                    lstNestSw.Items.Add("Views:  " + CStr(ArrViews.GetUpperBound(0)))
                    For intViwIndx As Integer = 0 To ArrViews.GetUpperBound(0)


                        lstNestSw.Items.Add("View.GetName2  " + ArrViews(intViwIndx).GetName2())

                        ArrScaleRatio = ArrViews(intViwIndx).ScaleRatio
                        If ArrScaleRatio(1) >= denPaperSizes(8) Then intindex = 8 Else intindex = 0
                        For x = 0 To 7
                            If (ArrScaleRatio(1) >= denPaperSizes(x)) And (ArrScaleRatio(1) < denPaperSizes(x + 1)) Then
                                intindex = x
                            End If
                        Next


                        If intAnsichtMasstab = "Vergr" Then DiffVarientAspect = -1
                        If intAnsichtMasstab = "Verkl" Then DiffVarientAspect = 1
                        ScaleRatioZahlerTemplIndexAlt = intindex + DiffVarientAspect
                        If ScaleRatioZahlerTemplIndexAlt < 0 Then ScaleRatioZahlerTemplIndexAlt = 0
                        If ScaleRatioZahlerTemplIndexAlt > 8 Then ScaleRatioZahlerTemplIndexAlt = 8
                        ArrScaleRatio(1) = denPaperSizes(ScaleRatioZahlerTemplIndexAlt)

                        ' A new ratio is written only when UseSheetScale is 0 and UseParentScale
                        ' is false; any other view is just logged.
                        If Not ((ArrViews(intViwIndx).UseSheetScale = 0) And Not (ArrViews(intViwIndx).UseParentScale)) Then
                            lstNestSw.Items.Add("Ansicht.UseParentScale = " + CStr(ArrViews(intViwIndx).UseSheetScale) + "    Ansicht.UseParentScale = " + CStr(ArrViews(intViwIndx).UseParentScale))
                        Else
                            ArrViews(intViwIndx).ScaleRatio = ArrScaleRatio
                        End If

                    Next
                ' Walks the views captured before the change and matches them to the snapshot by
                ' unique name. It therefore acts only when a snapshot was taken with "True", and
                ' then the "Vergr", "Verkl" and "False" tests below cannot match, so the step left
                ' over from the sheet calculation applies.
                Case "Blatt"
                    For Each varView In varAnnot
                        View = varView
                        For inIndX As Integer = 0 To arruniquenameView.GetUpperBound(0)
                            If View.GetUniqueName = (arruniquenameView(inIndX)) Then
                                lstNestSw.Items.Add("View.GetName2  " + View.GetName2())
                                ScaleRatioZahlerTemplIndexAlt = 0
                                ' Starts from the snapshot denominator rather than the view's
                                ' current one, so the sheet update cannot shift the starting
                                ' point.
                                ScaleRatioNennerTmplAlt = ArrScaleRatioNennerAlt(inIndX)
                                If ScaleRatioNennerTmplAlt >= denPaperSizes(8) Then intindex = 8 Else intindex = 0
                                For x = 0 To 7
                                    If (ScaleRatioNennerTmplAlt >= denPaperSizes(x)) And (ScaleRatioNennerTmplAlt < denPaperSizes(x + 1)) Then
                                        intindex = x
                                    End If
                                Next

                                If intAnsichtMasstab = "Vergr" Then DiffVarientAspect = -1
                                If intAnsichtMasstab = "Verkl" Then DiffVarientAspect = 1
                                ScaleRatioZahlerTemplIndexAlt = intindex + DiffVarientAspect
                                If ScaleRatioZahlerTemplIndexAlt < 0 Then ScaleRatioZahlerTemplIndexAlt = 0
                                If ScaleRatioZahlerTemplIndexAlt > 8 Then ScaleRatioZahlerTemplIndexAlt = 8

                                ScaleRatioNennerTmpl = denPaperSizes(ScaleRatioZahlerTemplIndexAlt)
                                If intAnsichtMasstab = "False" Then
                                    ScaleRatioNennerTmpl = ScaleRatioNennerTmplAlt
                                End If
                                ' Keeps the snapshot numerator and replaces only the denominator.
                                ArrScaleRatio(0) = ArrScaleRatioAlt(inIndX)
                                ArrScaleRatio(1) = ScaleRatioNennerTmpl

                                If Not ((View.UseSheetScale = 0) And Not (View.UseParentScale)) Then
                                    lstNestSw.Items.Add("Ansicht.UseParentScale = " + CStr(View.UseSheetScale) + "    Ansicht.UseParentScale = " + CStr(View.UseParentScale))
                                Else
                                    View.ScaleRatio = ArrScaleRatio
                                End If

                                ' The view is repositioned at its stored fraction of the new sheet
                                ' size, whether or not its scale was written.
                                ArrPosition(0) = ArrPositionX(inIndX) * dblTempLangeXAlt
                                ArrPosition(1) = ArrPositionY(inIndX) * dblTempLangeYAlt
                                View.Position = ArrPosition

                            End If
                        Next
                    Next
            End Select

            lstNestSw.Items.Add("  ")
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

        Catch ex As Exception
            ' Any unexpected error ends the method here with its message logged, and changes
            ' already applied to the sheet remain.
            lstNestSw.Items.Add("SheetSetup: ::::::::::::::::::::::::::::::  " + ex.Message)
        End Try
    End Sub
End Class
End Namespace
