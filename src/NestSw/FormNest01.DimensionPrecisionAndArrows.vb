' Three form procedures batch-edit display dimensions in the active drawing: their numeric
' precision, which side their arrows sit on, and their arrowhead styles. Each one gets parallel
' name and value arrays, picks out its keys, then walks ArrViews and strBlatt together by index,
' activating each sheet and view before reading that view's display dimensions. When the "Bereich"
' value is "Bemassung", only dimensions whose selection names match the current selection are
' changed; otherwise every display dimension in those views is. They share form state (IswModel,
' IswDrawing, swApp, ArrViews, strBlatt, strBlattAkt, lstNestSw), write problems to the list box
' instead of throwing, and on success return to strBlattAkt, clear the selection and rebuild.
Imports SolidWorks.Interop.sldworks
Imports System
Imports System.Runtime.InteropServices
Imports SolidWorks.Interop.swconst


Imports System.Array


Imports System.Data.SQLite

Namespace NestSw
Partial Public Class FormNest01
    Inherits Form

#Region "Variablen SolidWorksDokument"

#End Region

#Region "Variablen Solidworks zu Windows"

#End Region

#Region "Declaration Blatt Auswahl"
#End Region


    ''' <summary>
    ''' Applies one set of precision values to display dimensions. It runs only for drawings, and
    ''' only when all three arrays are non-Nothing. It reads the keys "Bereich", "UseDoc",
    ''' "Primary", "Dual", "PrimaryTol" and "DualTol", each matched exactly and paired with the
    ''' value at the same index in ArrEnumWert.
    ''' </summary>
    Private Sub BemassungGenauigkeit(ByVal ArrEnumName As System.Array, ByVal ArrEnumWert As System.Array, ByVal ArrEnumbol As System.Array)

         If (Not ActDocTyp = swDocumentTypes_e.swDocDRAWING)
             lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
             Exit Sub
         End If

        ' IswDrawing is pointed at the same model object so the drawing-only calls below can be
        ' made on it; this follows the drawing-type check, so parts and assemblies never reach it.
        IswDrawing = IswModel

         ' If any of these five is Nothing, the routine logs and returns before CommandInProgress
         ' is set or the document is touched.
         If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
             lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
             Exit Sub
         End If

         Try

            ' CommandInProgress stays True for the whole batch of edits and is reset both after
            ' the rebuild and in the Catch block, so a failure part way does not leave it set.
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True


            Dim UseDoc As String = ""
            Dim Bereich As String = ""

            ' -1 is kept for any key missing from the arrays; a present value is converted
            ' implicitly from the ArrEnumWert element, so non-numeric text throws and lands in the
            ' Catch.
            Dim iNewPrimary As Integer = -1
            Dim iNewDual As Integer = -1
            Dim iNewPrimaryTol As Integer = -1
            Dim iNewDualTol As Integer = -1

            ' Each entry is tested against every key; if a key appears twice, the later index wins
            ' because it overwrites the earlier value.
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Bereich" Then
                    Bereich = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "UseDoc" Then
                    UseDoc = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "Primary" Then
                    iNewPrimary = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "Dual" Then
                    iNewDual = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "PrimaryTol" Then
                    iNewPrimaryTol = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "DualTol" Then
                    iNewDualTol = ArrEnumWert(i)
                End If

            Next i

            ' With UseDoc exactly "True", all four values become -2 whatever was parsed, so the
            ' explicit Primary and Dual numbers are dropped; any other UseDoc text keeps them.
            If UseDoc = "True" Then
                iNewPrimary = -2
                iNewDual = -2
                iNewPrimaryTol = -2
                iNewDualTol = -2
            End If

            ' Stays Nothing unless Bereich is "Bemassung" and at least one dimension is selected;
            ' Nothing later means no dimension matches, so that path changes nothing.
            Dim ArrSelObj() As String = Nothing
            If Bereich = "Bemassung" Then

                Dim swSelMgr As ISelectionMgr
                Dim lSt As Long
                Dim i As Integer = -1

                swSelMgr = IswModel.SelectionManager

                ' Selection indices start at 1. Only dimension entries are kept, each appended by
                ' growing the array one slot, e.g. three selected dimensions among five selected
                ' items give ArrSelObj(0) to ArrSelObj(2). The names are taken before any sheet or
                ' view is activated, and later matching uses only these strings.
                For index As Integer = 1 To swSelMgr.GetSelectedObjectCount2(0)
                    lSt = swSelMgr.GetSelectedObjectType3(index, -1)

                    If lSt = swSelectType_e.swSelDIMENSIONS Then
                        i = i + 1
                        ReDim Preserve ArrSelObj(i)
                        ArrSelObj(i) = swSelMgr.GetSelectedObject(index).GetNameForSelection
                    End If
                Next index

                ' Called only on the selected-dimension path, after the names are recorded and
                ' before the loop below reads ArrViews and strBlatt.
                GetViewsArray("Dokument")

            End If

            ' strBlatt(j) must be the sheet holding ArrViews(j); the sheet is activated first so
            ' ActivateView can find the view by name, and a view that fails to activate is skipped
            ' without a message.
            For j As Integer = 0 To ArrViews.GetUpperBound(0)


                IswDrawing.ActivateSheet(strBlatt(j))

                'Aktive Ansicht
                If IswDrawing.ActivateView(ArrViews(j).GetName2) Then
                    Dim View As IView
                    Dim arrDispDim As Object


                    ' A Nothing result from GetDisplayDimensions skips the view.
                    View = IswDrawing.ActiveDrawingView
                        arrDispDim = View.GetDisplayDimensions

                        If Not IsNothing(arrDispDim) Then
                            ' Dimension Types iteration
                            Dim odisplayDim As IDisplayDimension
                            ' Outside the "Bemassung" case every display dimension in the view
                            ' gets the precision; inside it, each dimension is compared with all
                            ' captured names and set once per matching name.
                            For u As Integer = 0 To UBound(arrDispDim)
                                odisplayDim = arrDispDim(u)

                                If Bereich = "Bemassung" Then
                                    If Not IsNothing(ArrSelObj) Then
                                        ' Dimension Types iteration
                                        For m As Integer = 0 To ArrSelObj.GetUpperBound(0)
                                            If ArrSelObj(m) = odisplayDim.GetNameForSelection Then

                                                If Not IsNothing(odisplayDim) Then
                                                    odisplayDim.SetPrecision3(iNewPrimary, iNewDual, iNewPrimaryTol, iNewDualTol)
                                                End If
                                            End If
                                        Next m
                                    End If
                                Else
                                    odisplayDim.SetPrecision3(iNewPrimary, iNewDual, iNewPrimaryTol, iNewDualTol)
                                End If

                            Next u
                        End If
                    End If


                Next j

                ' After all views, the previously active sheet strBlattAkt is restored, the
                ' selection cleared, and a rebuild makes the changed dimensions redraw; the Catch
                ' path does none of these three.
                IswDrawing.ActivateSheet(strBlattAkt)
                IswModel.ClearSelection2(True)
                IswModel.EditRebuild3()

                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

                    Catch ex As Exception

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            ' No rollback is attempted: edits already made in earlier views are left as they are,
            ' and only the exception message goes to the list.
            lstNestSw.Items.Add("BemassungGenauigkeit: ::::::::::::::::::::::::::::::  " & ex.Message())

        End Try
    End Sub

    ''' <summary>
    ''' Sets which side the arrows are drawn on. It reads "Pfeilseite", "Bereich" and "Anpassung A0"
    ''' to "Anpassung A4". A Pfeilseite of "0" to "3" picks a fixed side, "5" decides per dimension
    ''' against a paper-size threshold, and any other value leaves arrows unchanged.
    ''' </summary>
    Private Sub BemaßungPfeilseiteEinstellen(ByVal ArrEnumName As System.Array, ByVal ArrEnumWert As System.Array, ByVal ArrEnumbol As System.Array)

        ' The five adjustments are parsed from ArrEnumWert and feed the threshold formula for each
        ' sheet size; Blattdoppelt holds the A0 value.
        Dim Blattdoppelt As Double
        Dim AnpassungA1 As Double
        Dim AnpassungA2 As Double
        Dim AnpassungA3 As Double
        Dim AnpassungA4 As Double


        If (Not ActDocTyp = swDocumentTypes_e.swDocDRAWING)
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If


        IswDrawing = IswModel
        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        Dim PfeilLinks As String = ""
        Dim PunktBereich As String = ""
        Dim PunktA0 As String = ""
        Dim PunktA1 As String = ""
        Dim PunktA2 As String = ""
        Dim PunktA3 As String = ""
        Dim PunktA4 As String = ""

        Try

            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Pfeilseite" Then
                    PfeilLinks = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "Bereich" Then
                    PunktBereich = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "Anpassung A0" Then
                    ' CDbl parses with the current culture, so the dot is swapped for that
                    ' culture's decimal separator, and "12.5" reads as 12.5 under any culture.
                    PunktA0 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If

                If ArrEnumName(i) = "Anpassung A1" Then
                    PunktA1 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If

                If ArrEnumName(i) = "Anpassung A2" Then
                    PunktA2 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If

                If ArrEnumName(i) = "Anpassung A3" Then
                    PunktA3 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If

                If ArrEnumName(i) = "Anpassung A4" Then
                    PunktA4 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If


            Next i

            ' All five conversions sit in the first Try, so a missing key (left as "") or
            ' non-numeric text makes CDbl throw, logs the message and exits before
            ' CommandInProgress is touched. All five entries are therefore required even when
            ' Pfeilseite is not "5".
            Blattdoppelt = CDbl(PunktA0)
            AnpassungA1 = CDbl(PunktA1)
            AnpassungA2 = CDbl(PunktA2)
            AnpassungA3 = CDbl(PunktA3)
            AnpassungA4 = CDbl(PunktA4)

        Catch ex As Exception
            lstNestSw.Items.Add("BemaßungPfeilseiteEinstellen AnpassungsWerte stimmen nicht !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub

        End Try
        Try

            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True

            Dim ArrSelObj() As String = Nothing
            If PunktBereich = "Bemassung" Then

                Dim swSelMgr As ISelectionMgr
                Dim lSt As Long
                Dim i As Integer = -1

                swSelMgr = IswModel.SelectionManager

                For index As Integer = 1 To swSelMgr.GetSelectedObjectCount2(0)
                    lSt = swSelMgr.GetSelectedObjectType3(index, -1)

                    If lSt = swSelectType_e.swSelDIMENSIONS Then
                        i = i + 1
                        ReDim Preserve ArrSelObj(i)
                        ArrSelObj(i) = swSelMgr.GetSelectedObject(index).GetNameForSelection
                    End If
                Next index

                GetViewsArray("Dokument")

            End If

            Dim DimPunkt As IDisplayDimension

            Dim scale2 As Double
            Dim ArrowZiel As Double
            Dim oArrDim As Object

            ' Read once for the whole document and multiplied into every view's threshold.
            scale2 = IswModel.Extension.GetUserPreferenceDouble(26, 0)

            For i As Integer = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(i))

                If IswDrawing.ActivateView(ArrViews(i).GetName2) Then
                    Dim oArrowScale As IView = IswDrawing.ActiveDrawingView
                    Dim oSheet As ISheet
                    Dim oProp As Object
                    Dim iPapier As Integer
                    Dim oScale As Double
                    Dim mStatus As Integer

                    ' The first element of the sheet properties is compared with the paper-size
                    ' enumeration to pick the adjustment for the sheet of this view.
                    oSheet = oArrowScale.Sheet
                    oProp = oSheet.GetProperties2
                    iPapier = oProp(0)

                    ' Each view starts with no adjustment; only A0 to A3 and the vertical A4 size
                    ' assign one here.
                    ArrowZiel = 0
                    If iPapier = swDwgPaperSizes_e.swDwgPaperA0size Then ArrowZiel = Blattdoppelt 'A0
                    If iPapier = swDwgPaperSizes_e.swDwgPaperA1size Then ArrowZiel = AnpassungA1 'A1
                    If iPapier = swDwgPaperSizes_e.swDwgPaperA2size Then ArrowZiel = AnpassungA2 'A2
                    If iPapier = swDwgPaperSizes_e.swDwgPaperA3size Then ArrowZiel = AnpassungA3 'A3
                    If iPapier = swDwgPaperSizes_e.swDwgPaperA4sizeVertical Then ArrowZiel = AnpassungA4 'A4

                    ' Worked example: with scale2 = 0.001 and an A3 adjustment of 50, ArrowZiel =
                    ' 0.001 * 1400 * 1.05 = 1.47. A sheet of any other size adds nothing and gets
                    ' 0.001 * 1400 = 1.4. The adjustment acts in thousandths, so 50 raises the
                    ' threshold by 5 percent.
                    ArrowZiel = scale2 * 1400 * (1 + ArrowZiel / 1000)

                    ' The view scale is read before the dimension loop so the "5" branch can
                    ' multiply each dimension's value by it.
                    oScale = oArrowScale.ScaleDecimal
                    lstNestSw.Items.Add("ArrViews(i).GetName2" & ArrViews(i).GetName2)
                    oArrDim = oArrowScale.GetDisplayDimensions

                    If Not IsNothing(oArrDim) Then

                        ' Dimension Types iteration

                        For u As Integer = 0 To UBound(oArrDim)
                            DimPunkt = oArrDim(u)

                            ' Type2 is read for every dimension, but only the "5" branch uses it,
                            ' to limit the out-in setting to linear dimensions.
                            mStatus = DimPunkt.Type2

                            If PunktBereich = "Bemassung" Then
                                If Not IsNothing(ArrSelObj) Then
                                    ' Dimension Types iteration
                                    For yy As Integer = 0 To ArrSelObj.GetUpperBound(0)
                                        ' A dimension is changed once per matching captured name,
                                        ' with the same Pfeilseite mapping as the whole-view
                                        ' branch below.
                                        If ArrSelObj(yy) = DimPunkt.GetNameForSelection Then
                                            If Not IsNothing(DimPunkt) Then

                                                If PfeilLinks = "0" Then
                                                    DimPunkt.ArrowSide = EnArrowDrehung.swArrowAuto

                                                End If
                                                If PfeilLinks = "1" Then
                                                    DimPunkt.ArrowSide = EnArrowDrehung.swArrowOutIn

                                                End If
                                                If PfeilLinks = "2" Then
                                                    DimPunkt.ArrowSide = EnArrowDrehung.swArrowInIn

                                                End If
                                                If PfeilLinks = "3" Then
                                                    DimPunkt.ArrowSide = EnArrowDrehung.swArrowInOut
                                                End If

                                                ' Mode "5": the dimension's value times the view
                                                ' scale is compared with ArrowZiel. With value 1.2,
                                                ' view scale 1 and threshold 1.47, a linear
                                                ' dimension gets out-in; a value of 2.0, or any
                                                ' non-linear dimension, gets automatic placement.
                                                If PfeilLinks = "5" Then
                                                    ' Zugriff aus 2. Dimension besonders für Kreisdurchmesser
                                                    ' vergleich mit Kreisdurchmesser in mm
                                                    Dim dimDim As IDimension
                                                    dimDim = DimPunkt.GetDimension2(0)
                                                    Dim DimDoppelt As Double

                                                    lstNestSw.Items.Add("dimDim.GetType" & dimDim.GetType().ToString())


                                                    DimDoppelt = dimDim.Value * oScale

                                                    If DimDoppelt < ArrowZiel And mStatus = swDimensionType_e.swLinearDimension Then
                                                        DimPunkt.ArrowSide = EnArrowDrehung.swArrowOutIn
                                                    Else
                                                        DimPunkt.ArrowSide = EnArrowDrehung.swArrowAuto
                                                    End If


                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Else

                                ' Without "Bemassung", every display dimension in each activated
                                ' view gets the arrow-side rule, with the same five cases as the
                                ' selected branch.
                                If Not IsNothing(DimPunkt) Then
                                    If PfeilLinks = "0" Then
                                        DimPunkt.ArrowSide = EnArrowDrehung.swArrowAuto

                                    End If
                                    If PfeilLinks = "1" Then
                                        DimPunkt.ArrowSide = EnArrowDrehung.swArrowOutIn


                                    End If
                                    If PfeilLinks = "2" Then
                                        DimPunkt.ArrowSide = EnArrowDrehung.swArrowInIn

                                    End If
                                    If PfeilLinks = "3" Then
                                        DimPunkt.ArrowSide = EnArrowDrehung.swArrowInOut
                                    End If

                                    If PfeilLinks = "5" Then
                                        Dim dimDim As IDimension
                                        dimDim = DimPunkt.GetDimension2(0)
                                        Dim DimDoppelt As Double
                                        DimDoppelt = dimDim.Value * oScale

                                        If DimDoppelt < ArrowZiel And mStatus = swDimensionType_e.swLinearDimension Then
                                            DimPunkt.ArrowSide = EnArrowDrehung.swArrowOutIn
                                        Else
                                            DimPunkt.ArrowSide = EnArrowDrehung.swArrowAuto
                                        End If
                                    End If

                                End If

                            End If

                        Next u

                    End If

                End If
            Next

            ' Only the success path restores strBlattAkt, clears the selection and rebuilds; the
            ' Catch below only resets CommandInProgress and logs.
            IswDrawing.ActivateSheet(strBlattAkt)
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

        Catch ex As Exception
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("BemaßungPfeilseiteEinstellen AnpassungsWerte stimmen nicht !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
        End Try
    End Sub

    ''' <summary>
    ''' Sets arrowhead styles for display dimensions from the keys "UseDoc", "Bereich", "Arrow1" and
    ''' "Arrow2". It uses the same drawing check, selection capture and sheet-and-view walk as the
    ''' precision routine.
    ''' </summary>
    Private Sub BemassungPfeileTyp(ByVal ArrEnumName As System.Array, ByVal ArrEnumWert As System.Array, ByVal ArrEnumbol As System.Array)

        If (Not ActDocTyp = swDocumentTypes_e.swDocDRAWING)
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        IswDrawing = IswModel

        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        Try

            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True

            Dim UseDoc As String = ""
            Dim Bereich As String = ""
            Dim arrowAuswahl1 As String = ""
            Dim arrowAuswahl2 As String = ""
            Dim arrowAuswahl As Integer
            Dim arrowAuswahlout As Integer

            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)

                If ArrEnumName(i) = "UseDoc" Then
                    UseDoc = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "Bereich" Then
                    Bereich = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "Arrow1" Then
                    arrowAuswahl1 = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "Arrow2" Then
                    arrowAuswahl2 = ArrEnumWert(i)
                End If

            Next i

            'Durch Textabgleich ändern
            Dim bUseDocument As Boolean
            ' bUseDocument starts False and becomes True only for the exact text "True"; "False",
            ' any other text or a missing key leave it False.
            If UseDoc = "True" Then
                bUseDocument = True
            End If

            If UseDoc = "False" Then
                bUseDocument = False
            End If
            ' Both style values must be present and convertible to Integer. CInt on a missing
            ' key's "" throws inside the Try, so the Catch resets CommandInProgress and logs
            ' before any dimension is changed.
            arrowAuswahl = CInt(arrowAuswahl1)
            arrowAuswahlout = CInt(arrowAuswahl2)


            Dim ArrSelObj() As String = Nothing
            If Bereich = "Bemassung" Then

                Dim swSelMgr As ISelectionMgr
                Dim lSt As Long
                Dim i As Integer = -1

                swSelMgr = IswModel.SelectionManager

                For index As Integer = 1 To swSelMgr.GetSelectedObjectCount2(0)
                    lSt = swSelMgr.GetSelectedObjectType3(index, -1)

                    If lSt = swSelectType_e.swSelDIMENSIONS Then
                        i = i + 1
                        ReDim Preserve ArrSelObj(i)
                        ArrSelObj(i) = swSelMgr.GetSelectedObject(index).GetNameForSelection
                    End If
                Next index

                GetViewsArray("Dokument")

            End If


            ' Views pair with strBlatt by index, as in the precision routine, and views that fail
            ' to activate are passed over.
            For j As Integer = 0 To ArrViews.GetUpperBound(0)


                IswDrawing.ActivateSheet(strBlatt(j))

                'Aktive Ansicht
                If IswDrawing.ActivateView(ArrViews(j).GetName2) Then
                    Dim View As IView
                    Dim arrDispDim As Object

                    View = IswDrawing.ActiveDrawingView
                        arrDispDim = View.GetDisplayDimensions

                        If Not IsNothing(arrDispDim) Then
                            ' Dimension Types iteration
                            Dim odisplayDim As IDisplayDimension
                            For kl As Integer = 0 To UBound(arrDispDim)
                                odisplayDim = arrDispDim(kl)

                                If Bereich = "Bemassung" Then
                                    If Not IsNothing(ArrSelObj) Then
                                        ' Dimension Types iteration
                                        For oo As Integer = 0 To ArrSelObj.GetUpperBound(0)
                                            If ArrSelObj(oo) = odisplayDim.GetNameForSelection Then

                                                If Not IsNothing(odisplayDim) Then
                                                    ' bUseDocument is passed as the first argument, the
                                                    ' Arrow1 value as the second and the Arrow2 value as
                                                    ' the third, the same for every matched dimension.
                                                    odisplayDim.SetArrowHeadStyle2(bUseDocument, arrowAuswahl, arrowAuswahlout)
                                                End If
                                            End If
                                        Next
                                    End If
                                Else
                                    odisplayDim.SetArrowHeadStyle2(bUseDocument, arrowAuswahl, arrowAuswahlout)
                                End If
                            Next kl
                        End If
                    End If


                Next

                ' Same closing sequence as the other two routines: back to strBlattAkt, selection
                ' cleared, rebuild.
                IswDrawing.ActivateSheet(strBlattAkt)
                IswModel.ClearSelection2(True)
                IswModel.EditRebuild3()

                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False

            Catch ex As Exception

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("BemassungTextZentrierent: ::::::::::::::::::::::::::::::  " & ex.Message())

        End Try

    End Sub

End Class
End Namespace
