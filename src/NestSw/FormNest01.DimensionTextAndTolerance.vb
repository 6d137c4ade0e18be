' Edits display dimensions in the active drawing using option arrays that pair names with values:
' one routine writes dimension texts, one switches text centering, and one sets tolerance type,
' values and fit display. Each routine requires a drawing and non-Nothing strBlatt, ArrViews and
' option arrays. It sets swApp.CommandInProgress while working and clears it on the normal end, on
' the no-selection exit and in the Catch. Selected dimensions are recorded by selection name, and
' views are walked through the index-aligned ArrViews and strBlatt. Each view's display dimensions
' are matched against those names before being changed, except when centering outside the
' "Bemassung" area, which changes all of them.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices.Marshal
Imports SolidWorks.Interop.swpublished
Imports NestSw

Namespace NestSw
Partial Public Class FormNest01
    Inherits Form


#Region "Bemassung"
#End Region


#Region "Bemassung SetText"
    ''' <summary>
    ''' Applies the "Nur Text", "Prefix", "Suffix", "Text oben" and "Text unten" options to every
    ''' selected dimension; an option whose value is "0~0" leaves that text part untouched.
    ''' </summary>
    Private Sub BemassungText(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then

            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        ' The assignment works as a cast to the drawing interface, which the document-type check
        ' above makes valid.
        IswDrawing = IswModel

        ' These checks run before the Try, so an early exit here never touches CommandInProgress.
        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        Dim strNur_Text = ""
        Dim strPrefix = ""
        Dim strSuffix = ""
        Dim strText_oben = ""
        Dim strText_unten = ""

        Try

            ' From here on, every exit path resets the flag: the no-selection exit, the normal end
            ' and the Catch.
            If Not swApp.CommandInProgress Then swApp.CommandInProgress = True

            ' Names and values are parallel arrays indexed alike; if a name appears twice, the
            ' later value wins, and a missing name leaves its text as "".
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Nur Text" Then strNur_Text = ArrEnumWert(i)
                If ArrEnumName(i) = "Prefix" Then strPrefix = ArrEnumWert(i)
                If ArrEnumName(i) = "Suffix" Then strSuffix = ArrEnumWert(i)
                If ArrEnumName(i) = "Text oben" Then strText_oben = ArrEnumWert(i)
                If ArrEnumName(i) = "Text unten" Then strText_unten = ArrEnumWert(i)
            Next i
            ' Stays Nothing until the first dimension is found, then grows by one slot per match
            ' through ReDim Preserve.
            Dim ArrSelectedObjects() As String = Nothing
            Dim swSelMgr As SolidWorks.Interop.sldworks.ISelectionMgr
            swSelMgr = IswModel.SelectionManager
            Dim iSelDim As Integer = -1
            Dim lSelType As Long
            Dim Arr() As String
            ReDim Arr(0)

            ' Selection indices run from 1. Only objects of type 14 are kept, by selection name.
            ' iSelDim counts from -1, so -1 afterwards means none were found.
            For i = 1 To swSelMgr.GetSelectedObjectCount2(0)
                lSelType = swSelMgr.GetSelectedObjectType3(i, -1)
                If lSelType = swSelectType_e.swSelDIMENSIONS Then
                    iSelDim += 1
                    ReDim Preserve ArrSelectedObjects(iSelDim)
                    ArrSelectedObjects(iSelDim) = swSelMgr.GetSelectedObject(i).GetNameForSelection
                End If
            Next

            ' Nothing would match below, so the method stops here with a message rather than
            ' walking every view.
            If iSelDim = -1 Then
                lstNestSw.Items.Add("Keine Bemaßungen ausgewählt !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                If swApp.CommandInProgress Then swApp.CommandInProgress = False
                Exit Sub
            End If

            ' ArrViews and strBlatt are read after this call; the loop expects strBlatt(n) to be
            ' the sheet that holds ArrViews(n).
            GetViewsArray("Blatt")


            For n As Integer = 0 To ArrViews.GetUpperBound(0)
                ' The sheet must be active before its view can be activated and read through
                ' ActiveDrawingView.
                IswDrawing.ActivateSheet(strBlatt(n))

                ' A view that cannot be activated is skipped, and its dimensions stay unchanged.
                If IswDrawing.ActivateView(ArrViews(n).GetName2) Then
                    Dim swView As SolidWorks.Interop.sldworks.IView
                    swView = IswDrawing.ActiveDrawingView
                    Dim ArrDimObject As Object
                    ' When this returns Nothing, the view is skipped by the check below; otherwise
                    ' the result is indexed as an array of display dimensions.
                    ArrDimObject = (swView.GetDisplayDimensions)
                    Dim swDispDim As SolidWorks.Interop.sldworks.IDisplayDimension

                    If Not IsNothing(ArrDimObject) Then

                        For k As Integer = 0 To UBound(ArrDimObject)
                            swDispDim = ArrDimObject(k)
                            If Not IsNothing(ArrSelectedObjects) Then
                                ' Each display dimension is compared with every selected name, so
                                ' a selected dimension is changed in whichever view it is found.
                                For p As Integer = 0 To ArrSelectedObjects.GetUpperBound(0)
                                    If ArrSelectedObjects(p) = swDispDim.GetNameForSelection Then
                                        If Not IsNothing(swDispDim) Then
                                            ' Parts 0 to 3 are written through SetText with the
                                            ' index used in each call; the lower text has its own
                                            ' call, SetLowerText.
                                            If strNur_Text <> "0~0" Then swDispDim.SetText(0, strNur_Text)
                                            If strPrefix <> "0~0" Then swDispDim.SetText(1, strPrefix)
                                            If strSuffix <> "0~0" Then swDispDim.SetText(2, strSuffix)
                                            If strText_oben <> "0~0" Then swDispDim.SetText(3, strText_oben)
                                            If strText_unten <> "0~0" Then swDispDim.SetLowerText(strText_unten)
                                        End If
                                    End If
                                Next p
                            End If
                        Next k
                    End If
                End If
            Next

            ' Clearing the selection and rebuilding makes the edited texts appear; the order is
            ' the same in all three routines.
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()

            If swApp.CommandInProgress Then swApp.CommandInProgress = False
        Catch ex As Exception
            If swApp.CommandInProgress Then swApp.CommandInProgress = False
            ' The message carries the routine name, so the list shows which of the three failed.
            lstNestSw.Items.Add("BemassungText: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Sets CenterText on dimensions. With "Bereich" = "Bemassung" only the selected ones change;
    ''' any other area value changes every display dimension in the listed views.
    ''' </summary>
    Private Sub BemassungTextZentrieren(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        IswDrawing = IswModel

        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        Try

            If Not swApp.CommandInProgress Then swApp.CommandInProgress = True
            Dim strZentrieren = ""
            Dim strBereich = ""

            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Bereich" Then strBereich = ArrEnumWert(i)
                If ArrEnumName(i) = "Zentriert" Then strZentrieren = ArrEnumWert(i)
            Next i
            Dim bolZentrieren As Boolean
            ' Only the exact string "True" turns centering on; any other value, including a
            ' missing option, turns it off.
            If strZentrieren = "True" Then bolZentrieren = True
            Dim ArrSelectedObjects() As String = Nothing
            Dim swSelMgr As SolidWorks.Interop.sldworks.ISelectionMgr
            Dim iSelDim As Integer
            Dim lSelType As Long
            Dim Arr() As String


            ' Only this branch collects the selection and refreshes the view arrays. Otherwise
            ' ArrViews and strBlatt are used exactly as they were before the call.
            If strBereich = "Bemassung" Then


                swSelMgr = IswModel.SelectionManager
                iSelDim = -1
                ReDim Arr(0)

                ' There is no no-selection exit here: if nothing is selected, ArrSelectedObjects
                ' stays Nothing, the check at the inner loop skips every dimension, and nothing
                ' changes.
                For i = 1 To swSelMgr.GetSelectedObjectCount2(0)
                    lSelType = swSelMgr.GetSelectedObjectType3(i, -1)
                    If lSelType = swSelectType_e.swSelDIMENSIONS Then
                        iSelDim += 1
                        ReDim Preserve ArrSelectedObjects(iSelDim)
                        ArrSelectedObjects(iSelDim) = swSelMgr.GetSelectedObject(i).GetNameForSelection
                    End If
                Next
                ' Called with "Dokument", while the text and tolerance routines pass "Blatt".
                GetViewsArray("Dokument")
            End If


            For n As Integer = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(n))

                If IswDrawing.ActivateView(ArrViews(n).GetName2) Then

                    Dim swView As SolidWorks.Interop.sldworks.IView
                    swView = IswDrawing.ActiveDrawingView
                    Dim ArrDimObject As Object
                    ArrDimObject = (swView.GetDisplayDimensions)
                    Dim swDispDim As SolidWorks.Interop.sldworks.IDisplayDimension

                    If Not IsNothing(ArrDimObject) Then


                        For k As Integer = 0 To UBound(ArrDimObject)
                            swDispDim = ArrDimObject(k)

                            If strBereich = "Bemassung" Then
                                If Not IsNothing(ArrSelectedObjects) Then


                                    For p As Integer = 0 To ArrSelectedObjects.GetUpperBound(0)
                                        If ArrSelectedObjects(p) = swDispDim.GetNameForSelection Then
                                            If Not IsNothing(swDispDim) Then swDispDim.CenterText = bolZentrieren

                                        End If
                                    Next p
                                End If

                            Else
                                ' Outside the "Bemassung" area, no name comparison is made, so
                                ' every dimension of every activated view is set.
                                swDispDim.CenterText = bolZentrieren
                            End If
                        Next k
                    End If

                End If


            Next

            ' The loop leaves the sheet of the last processed view active, so the sheet held in
            ' strBlattAkt is reactivated.
            IswDrawing.ActivateSheet(strBlattAkt)

            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()
            If swApp.CommandInProgress Then swApp.CommandInProgress = False

        Catch ex As Exception
            If swApp.CommandInProgress Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("BemassungTextZentrierent: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub
#End Region


#Region "Bemassung Toleranz"
    ''' <summary>
    ''' Sets the tolerance of every selected dimension from "Toleranz Typ", min/max values, hole and
    ''' shaft fits, display style and parentheses. Type, values and style are converted once before
    ''' any dimension is touched.
    ''' </summary>
    Private Sub BemassungToleranz(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        IswDrawing = IswModel

        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        Try

            If Not swApp.CommandInProgress Then swApp.CommandInProgress = True
            Dim strToleranzTyp = ""
            Dim strBohrung = ""
            Dim strWelle = ""
            Dim strMinWert = ""
            Dim strMaxWert = ""
            Dim strAnzeigeart = ""
            Dim strKlammer = ""
            Dim Toleranztyp As Integer
            Dim dblMinwert As Double
            Dim dblMaxwert As Double
            Dim intAnzeigeart As Integer
            Dim bolKlammer As Boolean
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Toleranz Typ" Then strToleranzTyp = ArrEnumWert(i)
                If ArrEnumName(i) = "Bohrung" Then strBohrung = ArrEnumWert(i)
                If ArrEnumName(i) = "Welle" Then strWelle = ArrEnumWert(i)
                ' The decimal point is swapped for the culture's decimal separator before the
                ' implicit conversion to Double below, so "0.05" reads as 0.05 under any culture.
                If ArrEnumName(i) = "Min Wert" Then strMinWert = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                If ArrEnumName(i) = "Max Wert" Then strMaxWert = Replace(ArrEnumWert(i), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                If ArrEnumName(i) = "Anpassen der Anzeigeart" Then strAnzeigeart = ArrEnumWert(i)
                If ArrEnumName(i) = "Klammern anzeigen" Then strKlammer = ArrEnumWert(i)
            Next i
            ' These are implicit string conversions. A value that does not convert throws here and
            ' ends in the Catch before any selection is read or any dimension is changed.
            Toleranztyp = strToleranzTyp
            dblMinwert = strMinWert
            ' After the separator swap above, "0.05" becomes 0.05 and is divided by 1000 when
            ' passed to SetValues, giving 0.00005 in the model's meter units.
            dblMaxwert = strMaxWert
            intAnzeigeart = strAnzeigeart

            ' If strKlammer is neither "True" nor "False", bolKlammer keeps its default of False.
            If strKlammer = "True" Then bolKlammer = True
            If strKlammer = "False" Then bolKlammer = False

            Dim ArrSelectedObjects() As String = Nothing
            Dim swSelMgr As SolidWorks.Interop.sldworks.ISelectionMgr
            swSelMgr = IswModel.SelectionManager
            Dim iSelDim As Integer = -1
            Dim lSelType As Long
            Dim Arr() As String
            ReDim Arr(0)

            For i = 1 To swSelMgr.GetSelectedObjectCount2(0)
                lSelType = swSelMgr.GetSelectedObjectType3(i, -1)
                If lSelType = swSelectType_e.swSelDIMENSIONS Then
                    iSelDim += 1
                    ReDim Preserve ArrSelectedObjects(iSelDim)
                    ArrSelectedObjects(iSelDim) = swSelMgr.GetSelectedObject(i).GetNameForSelection
                End If
            Next

            ' As in the text routine, nothing would match without selected dimensions, so the
            ' routine leaves early and resets the flag.
            If iSelDim = -1 Then
                lstNestSw.Items.Add("Keine Bemaßungen ausgewählt !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                If swApp.CommandInProgress Then swApp.CommandInProgress = False
                Exit Sub
            End If

            GetViewsArray("Blatt")


            For n As Integer = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(n))

                If IswDrawing.ActivateView(ArrViews(n).GetName2) Then
                    Dim swView As SolidWorks.Interop.sldworks.IView
                    swView = IswDrawing.ActiveDrawingView
                    Dim ArrDimObject As Object
                    ArrDimObject = (swView.GetDisplayDimensions)
                    Dim swDispDim As SolidWorks.Interop.sldworks.IDisplayDimension

                    Dim iDimTol As SolidWorks.Interop.sldworks.IDimensionTolerance
                    Dim idim As SolidWorks.Interop.sldworks.IDimension
                    If Not IsNothing(ArrDimObject) Then

                        For k As Integer = 0 To UBound(ArrDimObject)
                            swDispDim = ArrDimObject(k)
                            For p As Integer = 0 To ArrSelectedObjects.GetUpperBound(0)
                                If Not IsNothing(ArrSelectedObjects) Then
                                    If ArrSelectedObjects(p) = swDispDim.GetNameForSelection Then
                                        If Not IsNothing(swDispDim) Then
                                            ' Index 0 takes the first dimension behind the display
                                            ' dimension, and its tolerance object receives all the
                                            ' settings below.
                                            idim = swDispDim.GetDimension2(0)
                                            iDimTol = idim.Tolerance
                                            ' The type is set before the values, and the Select
                                            ' below picks which values make sense for that type
                                            ' number.
                                            iDimTol.Type = Toleranztyp

                                            Select Case Toleranztyp
                                                ' Types 0 and 1 have their min/max reset to zero and
                                                ' their fit values cleared.
                                                Case 0 ' "None"
                                                    lstNestSw.Items.Add("bolMinMaxValue = " & iDimTol.SetValues(0.0, 0.0))
                                                    lstNestSw.Items.Add("bolHoleFit = " & iDimTol.SetFitValues(Nothing, Nothing))

                                                Case 1 ' "Basic"
                                                    lstNestSw.Items.Add("bolMinMaxValue = " & iDimTol.SetValues(0.0, 0.0))
                                                    lstNestSw.Items.Add("bolHoleFit = " & iDimTol.SetFitValues(Nothing, Nothing))

                                                ' Only these types use the entered min/max, scaled
                                                ' by 1/1000. An entry of 0.1 and 0.2 becomes 0.0001
                                                ' and 0.0002.
                                                Case 2, 3, 4
                                                    lstNestSw.Items.Add(" bolMinMaxValue = " & iDimTol.SetValues(dblMinwert / 1000, dblMaxwert / 1000))

                                                ' Types 5 and 6 have their values reset to zero,
                                                ' while their fit values are left alone.
                                                Case 5, 6
                                                    lstNestSw.Items.Add(" bolMinMaxValue = " & iDimTol.SetValues(0.0, 0.0))

                                                Case 7
                                                    ' A "0~0" hole or shaft entry is passed on as
                                                    ' Nothing, so a fit can name only one side.
                                                    If strBohrung = "0~0" Then strBohrung = Nothing
                                                    If strWelle = "0~0" Then strWelle = Nothing
                                                    lstNestSw.Items.Add("  bolHoleFit = " & iDimTol.SetFitValues(strBohrung, strWelle))
                                                Case 8, 9
                                                    ' Types 8 and 9 expect exactly one of hole and shaft
                                                    ' to be "0~0". With both set, the fit values are
                                                    ' cleared and a message explains the rule.
                                                    If strBohrung <> "0~0" And strWelle <> "0~0" Then
                                                        lstNestSw.Items.Add("  bolHoleFit = " & iDimTol.SetFitValues(Nothing, Nothing))
                                                        MessageBox.Show("Für Toleranz Typ 8 und 9 eine Wert muss '0~0' sein!")
                                                    End If
                                                    ' With both at "0~0", only the message is shown, and
                                                    ' no fit values are written.
                                                    If strBohrung = "0~0" And strWelle = "0~0" Then MessageBox.Show("Für Toleranz Typ 8 und 9 eine Wert darf nich '0~0' sein!")

                                                    ' The one side that is set is written, and the other
                                                    ' side is passed as Nothing.
                                                    If strBohrung <> "0~0" And strWelle = "0~0" Then lstNestSw.Items.Add("  bolHoleFit = " & iDimTol.SetFitValues(strBohrung, Nothing))
                                                    If strBohrung = "0~0" And strWelle <> "0~0" Then lstNestSw.Items.Add("  bolHoleFit = " & iDimTol.SetFitValues(Nothing, strWelle))

                                            End Select

                                            ' Display style and parentheses are applied to every
                                            ' matched dimension, whatever its type. Messages from
                                            ' types 8 and 9 also repeat once per matched
                                            ' dimension.
                                            iDimTol.FitDisplayStyle = intAnzeigeart
                                            iDimTol.ShowParenthesis = bolKlammer

                                        End If
                                    End If

                                End If

                            Next p
                        Next k
                    End If

                End If

            Next
            ' Redraws the graphics before clearing the selection and rebuilding, so the new
            ' tolerances are shown.
            IswModel.GraphicsRedraw2()
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()

            If swApp.CommandInProgress Then swApp.CommandInProgress = False
        Catch ex As Exception
            If swApp.CommandInProgress Then swApp.CommandInProgress = False
            ' Logs the failure under this routine's name after the flag is reset.
            lstNestSw.Items.Add("BemassungToleranz: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

#End Region




End Class
End Namespace
