' Adjusts display dimensions on a SolidWorks drawing from name/value option arrays. One routine
' sets the four precision values. The other sets the arrow side, either to a fixed code or by
' comparing each dimension's scaled value with a threshold that depends on the sheet. Both read an
' option by finding its key in ArrEnumName and taking the value at the same index in ArrEnumWert,
' then walk ArrViews with strBlatt as the sheet name for each view at the same index. With Bereich
' set to "Bemassung" only dimensions matching the current selection change; any other value
' changes every dimension in each view.
Imports System.Data.Odbc
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Threading.Thread
Imports System.Math
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form


#Region " Modul Bemassung"

    ''' <summary>
    ''' Options come as parallel arrays, and ArrEnumbol is only checked for Nothing. Errors inside
    ''' the Try are written to lstNestSw instead of being raised.
    ''' </summary>
    Private Sub BemassungGenauigkeit(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        ' Any document that is not a drawing is turned away before IswModel is assigned to
        ' IswDrawing.
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        IswDrawing = IswModel
        ' Or does not short-circuit, but IsNothing cannot fail, so every argument is checked and
        ' any Nothing stops the run with a message.
        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        Try
            Dim ImWert As String = ""
            Dim StrDualTol As String = ""
            ' Precision keys missing from the options stay at -1 and are passed to SetPrecision3
            ' as they are.
            Dim IntPrimary As Integer = -1
            Dim IntDual As Integer = -1
            Dim IntPrimaryTol As Integer = -1
            Dim IntDualTol As Integer = -1

            ' A later duplicate of a key overwrites an earlier one. The Integer assignments
            ' convert the value implicitly, so a non-numeric Primary, Dual, PrimaryTol or DualTol
            ' ends in the Catch before any dimension changes.
            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Bereich" Then
                    ImWert = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "UseDoc" Then
                    StrDualTol = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Primary" Then
                    IntPrimary = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Dual" Then
                    IntDual = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "PrimaryTol" Then
                    IntPrimaryTol = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "DualTol" Then
                    IntDualTol = ArrEnumWert(i)
                End If
            Next
            ' UseDoc must be exactly the text "True". Then all four values become -2, whatever the
            ' individual keys said.
            If StrDualTol = "True" Then
                IntPrimary = -2
                IntDual = -2
                IntPrimaryTol = -2
                IntDualTol = -2
            End If
            Dim StrIstArr() As String = Nothing
            ' In selection mode the names of selected dimensions are captured first, with
            ' selection indices starting at 1. Other selected object types are skipped. If no
            ' dimension is selected, StrIstArr stays Nothing and nothing is changed.
            If ImWert = "Bemassung" Then
                Dim SelMgr As ISelectionMgr = IswModel.SelectionManager
                Dim intStand As Integer = -1
                Dim Arr01(0) As String

                For i = 1 To SelMgr.GetSelectedObjectCount2(0)
                    Dim swSelectType As Long = SelMgr.GetSelectedObjectType3(i, -1)
                    If swSelectType = swSelectType_e.swSelDIMENSIONS Then
                        intStand = intStand + 1
                        ReDim Preserve StrIstArr(intStand)
                        StrIstArr(intStand) = SelMgr.GetSelectedObject(i).GetNameForSelection
                    End If
                Next

                ' GetViewsArray is called with "Dokument" after the names are captured and before
                ' the loop reads strBlatt and ArrViews.
                GetViewsArray("Dokument")
            End If



            ' strBlatt(v) must name the sheet holding ArrViews(v), so strBlatt needs at least as
            ' many entries as ArrViews. A view that cannot be activated by its name is skipped.
            For v = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(v))
                If IswDrawing.ActivateView(ArrViews(v).GetName2()) Then
                    Dim SldView As IView = IswDrawing.ActiveDrawingView

                    ' A view for which GetDisplayDimensions returns Nothing is skipped.
                    Dim DimArray As Object = SldView.GetDisplayDimensions
                    If Not IsNothing(DimArray) Then
                        For i As Integer = 0 To UBound(DimArray)
                            Dim SWDim As IDisplayDimension = DimArray(i)

                            If ImWert = "Bemassung" Then
                                If Not IsNothing(StrIstArr) Then
                                    ' Each dimension is matched by comparing its selection name
                                    ' with every captured name. A name captured twice only applies
                                    ' the same precision twice.
                                    For j = 0 To StrIstArr.GetUpperBound(0)
                                        If StrIstArr(j) = SWDim.GetNameForSelection Then
                                            If Not IsNothing(SWDim) Then
                                                SWDim.SetPrecision3(IntPrimary, IntDual, IntPrimaryTol, IntDualTol)
                                            End If
                                        End If
                                    Next
                                End If
                            Else
                                ' Outside selection mode, every display dimension of every listed
                                ' view gets the same four values.
                                SWDim.SetPrecision3(IntPrimary, IntDual, IntPrimaryTol, IntDualTol)
                            End If
                        Next
                    End If
                End If
            Next
            ' These closing steps sit inside the Try, so an exception in the loop leaves the last
            ' activated sheet active and skips the rebuild.
            IswDrawing.ActivateSheet(strBlattAkt)
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()
        Catch ex As Exception
            lstNestSw.Items.Add("BemassungGenauigkeit: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Reads the arrow side code and five adjustment values, then applies the arrow side to each
    ''' dimension. ArrEnumbol is only checked for Nothing.
    ''' </summary>
    Private Sub BemaßungPfeilseiteEinstellen(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        IswDrawing = IswModel
        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        Dim Pfeil As String = ""
        Dim Bereich As String = ""

        Dim StrAnpassungA0 As String = ""
        Dim StrAnpassungA1 As String = ""
        Dim StrAnpassungA2 As String = ""
        Dim StrAnpassungA3 As String = ""
        Dim StrAnpassungA4 As String = ""

        Dim AnpassungA0 As Double
        Dim AnpassungA1 As Double
        Dim AnpassungA2 As Double
        Dim AnpassungA3 As Double
        Dim AnpassungA4 As Double
        ' This first Try covers only parsing. The Double assignments below throw on an empty
        ' string, so all five keys Anpassung A0 to A4 must be present and numeric, or the method
        ' logs and returns before touching the drawing.
        Try

            For i = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Pfeilseite" Then
                    Pfeil = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Bereich" Then
                    Bereich = ArrEnumWert(i)
                End If

                If ArrEnumName(i) = "Anpassung A0" Then
                    ' The point is swapped for the culture's decimal separator so that the
                    ' implicit String to Double conversion below parses it under any culture.
                    StrAnpassungA0 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If
                If ArrEnumName(i) = "Anpassung A1" Then
                    StrAnpassungA1 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If
                If ArrEnumName(i) = "Anpassung A2" Then
                    StrAnpassungA2 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If
                If ArrEnumName(i) = "Anpassung A3" Then
                    StrAnpassungA3 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If
                If ArrEnumName(i) = "Anpassung A4" Then
                    StrAnpassungA4 = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                End If

            Next

            ' Example: "1.5" under a culture with a comma separator becomes "1,5" and converts to
            ' 1.5.
            AnpassungA0 = StrAnpassungA0
            AnpassungA1 = StrAnpassungA1
            AnpassungA2 = StrAnpassungA2
            AnpassungA3 = StrAnpassungA3
            AnpassungA4 = StrAnpassungA4


        Catch ex As Exception
            lstNestSw.Items.Add("BemaßungPfeilseiteEinstellen AnpassungsWerte stimmen nicht !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End Try


        Try
            Dim StrAnzahlIst() As String = Nothing
            ' Selection names are captured as in BemassungGenauigkeit, and StrAnzahlIst stays
            ' Nothing when no dimension is selected.
            If Bereich = "Bemassung" Then
                Dim SelMgr As ISelectionMgr = IswModel.SelectionManager
                Dim intStand As Integer = -1
                Dim Arr01(0) As String

                For i = 1 To SelMgr.GetSelectedObjectCount2(0)
                    Dim swSelectType As Long = SelMgr.GetSelectedObjectType3(i, -1)
                    If swSelectType = swSelectType_e.swSelDIMENSIONS Then
                        intStand = intStand + 1
                        ReDim Preserve StrAnzahlIst(intStand)
                        StrAnzahlIst(intStand) = SelMgr.GetSelectedObject(i).GetNameForSelection
                    End If
                Next

                GetViewsArray("Dokument")
            End If

            ' User preference 26 is read once for the document and scales the threshold that arrow
            ' side code 5 uses in every view.
            Dim intFaktor As Double = IswModel.Extension.GetUserPreferenceDouble(26, 0)

            Dim iPfeil As Double
            For v = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(v))
                If IswDrawing.ActivateView(ArrViews(v).GetName2()) Then
                    Dim SldView As IView
                    SldView = IswDrawing.ActiveDrawingView
                    Dim swViewScale As Double
                    Dim SldSheet As ISheet
                    Dim proparray As Object
                    Dim propvalue As Integer
                    SldSheet = SldView.Sheet
                    proparray = SldSheet.GetProperties2
                    ' The first sheet property selects the adjustment, with 11 down to 7 mapping
                    ' to A0 down to A4. Any other value gives no adjustment.
                    propvalue = proparray(0)
                    ' iPfeil is reset for each view, so a sheet whose first property is not listed
                    ' gets no adjustment instead of the previous view's.
                    iPfeil = 0
                    If propvalue = 11 Then
                        iPfeil = AnpassungA0
                    End If
                    If propvalue = 10 Then
                        iPfeil = AnpassungA1
                    End If
                    If propvalue = 9 Then
                        iPfeil = AnpassungA2
                    End If
                    If propvalue = 8 Then
                        iPfeil = AnpassungA3
                    End If
                    If propvalue = 7 Then
                        iPfeil = AnpassungA4
                    End If
                    ' The threshold is the preference value times 1400, raised by the adjustment
                    ' in thousandths. Example: preference 0.002 with adjustment 50 gives 0.002 *
                    ' 1400 * 1.05 = 2.94, and adjustment 0 gives 2.8.
                    iPfeil = intFaktor * 1400 * (1 + (iPfeil / 1000))
                    swViewScale = SldView.ScaleDecimal
                    ' The name of each view that activates is written to the list.
                    lstNestSw.Items.Add("ArrViews(i).GetName2" & ArrViews(v).GetName2())
                    Dim DimArray As Object = SldView.GetDisplayDimensions

                    If Not IsNothing(DimArray) Then
                        For i As Integer = 0 To UBound(DimArray)
                            Dim SWDim As IDisplayDimension = DimArray(i)
                            Dim intDimType As Integer = SWDim.Type2
                            If Bereich = "Bemassung" Then
                                If Not IsNothing(StrAnzahlIst) Then
                                    For j = 0 To StrAnzahlIst.GetUpperBound(0)
                                        If StrAnzahlIst(j) = SWDim.GetNameForSelection Then
                                            If Not IsNothing(SWDim) Then
                                                ' Codes 0 to 3 are assigned directly as the
                                                ' ArrowSide value, code 5 picks a side per
                                                ' dimension, and any other code leaves the dimension
                                                ' unchanged.
                                                If Pfeil = "0" Then SWDim.ArrowSide = 0
                                                If Pfeil = "1" Then SWDim.ArrowSide = 1
                                                If Pfeil = "2" Then SWDim.ArrowSide = 2
                                                If Pfeil = "3" Then SWDim.ArrowSide = 3
                                                If Pfeil = "5" Then
                                                    Dim dimDim As IDimension
                                                    ' For code 5 the dimension value times the view
                                                    ' scale is compared with the threshold. Only a Type2
                                                    ' of 2 below it gets side 1, and everything else
                                                    ' gets 0. Example: value 2.0 at scale 1 against 2.94
                                                    ' gives 1, and value 5.0 gives 0.
                                                    dimDim = SWDim.GetDimension2(0)
                                                    lstNestSw.Items.Add("dimDim.GetType" & dimDim.GetType)
                                                    Dim dimDimValue As Double = dimDim.Value * swViewScale
                                                    If dimDimValue < (iPfeil) And intDimType = 2 Then
                                                        SWDim.ArrowSide = 1
                                                    Else
                                                        SWDim.ArrowSide = 0
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                End If
                            Else
                                ' This branch repeats the arrow logic of the selection branch for
                                ' every dimension, so a change to one must be made in the other as
                                ' well.
                                If Not IsNothing(SWDim) Then
                                    If Pfeil = "0" Then SWDim.ArrowSide = 0
                                    If Pfeil = "1" Then SWDim.ArrowSide = 1
                                    If Pfeil = "2" Then SWDim.ArrowSide = 2
                                    If Pfeil = "3" Then SWDim.ArrowSide = 3
                                    If Pfeil = "5" Then
                                        Dim dimDim As IDimension
                                        dimDim = SWDim.GetDimension2(0)
                                        Dim dimDimValue As Double = dimDim.Value * swViewScale
                                        If dimDimValue < (iPfeil) And intDimType = 2 Then
                                            SWDim.ArrowSide = 1
                                        Else
                                            SWDim.ArrowSide = 0
                                        End If
                                    End If
                                End If
                            End If
                        Next
                    End If
                End If
            Next
            ' As in BemassungGenauigkeit, an exception before these lines skips returning to
            ' strBlattAkt, clearing the selection and rebuilding.
            IswDrawing.ActivateSheet(strBlattAkt)
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()
        Catch ex As Exception
            ' Any failure in this second Try is logged with the same text as a parsing failure in
            ' the first one.
            lstNestSw.Items.Add("BemaßungPfeilseiteEinstellen AnpassungsWerte stimmen nicht !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End Try
    End Sub

#End Region

End Class
End Namespace
