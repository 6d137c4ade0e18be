' Applies a tolerance setup to the dimensions currently selected in the active drawing. Settings
' arrive as parallel name and value arrays and are picked out by their German labels, then the
' selection names of every selected dimension are collected. The views from GetViewsArray are
' walked sheet by sheet; each display dimension whose selection name matches a collected one gets
' its tolerance type, limit values or fit classes, fit display style and parentheses set. Results
' of the setter calls and any error go to lstNestSw, and the model is redrawn and rebuilt at the
' end.
Imports System.Data.SqlClient
Imports Devart.Data.SQLite
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.swcommands
Imports System.Math

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' ArrEnumName and ArrEnumWert are read as a pair by index, so ArrEnumWert needs at least as
    ''' many entries as ArrEnumName.
    ''' </summary>
    Private Sub BemassungToleranz(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)

        ' Anything other than a drawing only logs a message and changes nothing.
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        Else
            ' IswDrawing takes the shared model so that the sheet and view activation calls below
            ' can be made on it.
            IswDrawing = IswModel
        End If

        Dim swViewActiv As IView
        Dim varBemass As Object
        Dim swDispDim As IDisplayDimension
        Dim swDim As IDimension
        Dim swDimTol As IDimensionTolerance

        ' The shared strBlatt and ArrViews must already exist here, even though GetViewsArray
        ' fills them again further down.
        If IsNothing(strBlatt) Or IsNothing(ArrViews) Or IsNothing(ArrEnumName) Or IsNothing(ArrEnumWert) Or IsNothing(ArrEnumbol) Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        Try
            Dim strTolTyp As String = String.Empty
            Dim strHole As String = String.Empty
            Dim strShaft As String = String.Empty
            Dim strMinWert As String = String.Empty
            Dim strMaxWert As String = String.Empty
            Dim ModeAnpassen As String = String.Empty
            Dim Parentheses As String = String.Empty

            ' A label that appears twice keeps its last value, and a missing label leaves its
            ' variable as an empty string.
            For z As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(z) = "Toleranz Typ" Then strTolTyp = ArrEnumWert(z)
                If ArrEnumName(z) = "Bohrung" Then strHole = ArrEnumWert(z)
                If ArrEnumName(z) = "Welle" Then strShaft = ArrEnumWert(z)
                ' The dot is swapped for the culture's decimal separator so the implicit Double
                ' conversion reads it under any culture, e.g. "0.05" is 0.05.
                If ArrEnumName(z) = "Min Wert" Then strMinWert = Replace(ArrEnumWert(z), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                If ArrEnumName(z) = "Max Wert" Then strMaxWert = Replace(ArrEnumWert(z), ".", Globalization.NumberFormatInfo.CurrentInfo.NumberDecimalSeparator)
                If ArrEnumName(z) = "Anpassen der Anzeigeart" Then ModeAnpassen = ArrEnumWert(z)
                If ArrEnumName(z) = "Klammern anzeigen" Then Parentheses = ArrEnumWert(z)
            Next

            Dim bolshowparentheses As Boolean

            'ToleranzTypen: In the following code snippet boolParenthesis is a boolean value that specifies whether or not to show the parentheses and boolFitDispStyle is a value of the swFitDisplayStyle_e enumeration that specifies how the Fit shows between the hole and shaft tolerance types:
            Dim intTolType As Integer = strTolTyp
            Dim dblMinWert As Double = strMinWert
            Dim dblMaxWert As Double = strMaxWert
            Dim intModeStyle As Integer = ModeAnpassen
            ' Any text other than "True" leaves the flag at its default of False.
            If Parentheses = "True" Then bolshowparentheses = True
            If Parentheses = "False" Then bolshowparentheses = False

            Dim selList() As String
            selList = Nothing
            Dim swSelectMgr As ISelectionMgr
            swSelectMgr = IswModel.SelectionManager
            Dim iSelCount As Integer
            ' iSelCount holds the index of the last stored name; it stays -1 when no dimension is
            ' selected.
            iSelCount = -1
            Dim longtype As Long
            Dim listOfInstsNotAdded As String()
            listOfInstsNotAdded = New String(0) {}

            ' Selection indices start at 1, and the mark -1 counts objects with any mark.
            For d As Integer = 1 To swSelectMgr.GetSelectedObjectCount2(0)
                longtype = swSelectMgr.GetSelectedObjectType3(d, -1)

                If longtype = swSelectType_e.swSelDIMENSIONS Then
                    iSelCount = iSelCount + 1

                    ' The array grows by one per selected dimension. For example, three selected
                    ' dimensions give selList(0) to selList(2).
                    ReDim Preserve selList(iSelCount)
                    ' Only the selection name is kept. It is later compared with each view's
                    ' display dimensions to find the same dimension again.
                    selList(iSelCount) = swSelectMgr.GetSelectedObject(d).GetNameForSelection
                End If
            Next

            If iSelCount = -1 Then
                lstNestSw.Items.Add("Keine Bemaßungen ausgewählt !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                Exit Sub
            End If

            ' strBlatt(j) and ArrViews(j) are used as a pair, so the sheet of each view is
            ' activated before the view itself.
            GetViewsArray("Blatt")

            For j As Integer = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(j))
                ' A view that cannot be activated is skipped along with all its dimensions.
                If IswDrawing.ActivateView(ArrViews(j).GetName2) Then
                    swViewActiv = IswDrawing.ActiveDrawingView
                    varBemass = swViewActiv.GetDisplayDimensions

                    If Not IsNothing(varBemass) Then

                        For k As Integer = 0 To UBound(varBemass)
                            swDispDim = varBemass(k)
                            ' Every display dimension is compared with every selected name, so a
                            ' match is found regardless of selection order.
                            For jk As Integer = 0 To selList.GetUpperBound(0)
                                If Not IsNothing((selList)) Then
                                    If selList(jk) = swDispDim.GetNameForSelection Then
                                        If Not IsNothing((swDispDim)) Then

                                            swDim = swDispDim.GetDimension2(0)


                                            swDimTol = swDim.Tolerance
                                            swDimTol.Type = intTolType

                                            ' Types 0, 1, 5 and 6 reset values and/or fits. Types
                                            ' 2 to 4 take the limits divided by 1000, because the
                                            ' API expects metres; "0.05" becomes 0.00005. Type 7
                                            ' uses both fit classes, and types 8 and 9 need
                                            ' exactly one of them to be "0~0".
                                            Select Case intTolType
                                                Case 0
                                                    lstNestSw.Items.Add("bolMinMaxValue = " & swDimTol.SetValues(0, 0))
                                                    lstNestSw.Items.Add("bolHoleFit = " & swDimTol.SetFitValues(Nothing, Nothing))
                                                Case 1
                                                    lstNestSw.Items.Add("bolMinMaxValue = " & swDimTol.SetValues(0, 0))
                                                    lstNestSw.Items.Add("bolHoleFit = " & swDimTol.SetFitValues(Nothing, Nothing))
                                                Case 2, 3, 4
                                                    lstNestSw.Items.Add(" bolMinMaxValue = " & swDimTol.SetValues(dblMinWert / 1000, dblMaxWert / 1000))
                                                Case 5, 6
                                                    lstNestSw.Items.Add(" bolMinMaxValue = " & swDimTol.SetValues(0, 0))
                                                Case 7
                                                    ' "0~0" means no fit class and is passed as Nothing.
                                                    ' The variable stays Nothing for later matching
                                                    ' dimensions, which keeps the outcome the same.
                                                    If strHole = "0~0" Then strHole = Nothing
                                                    If strShaft = "0~0" Then strShaft = Nothing
                                                    lstNestSw.Items.Add("  bolHoleFit = " & swDimTol.SetFitValues(strHole, strShaft))
                                                Case 8, 9
                                                    ' When both classes are given, the fits are cleared
                                                    ' and a message box appears once for each matching
                                                    ' dimension.
                                                    If strHole <> "0~0" And strShaft <> "0~0" Then
                                                        lstNestSw.Items.Add("  bolHoleFit = " & swDimTol.SetFitValues(Nothing, Nothing))
                                                        MessageBox.Show("Für Toleranz Typ 8 und 9 eine Wert muss '0~0' sein!")

                                                    End If

                                                    ' When both are "0~0", only the warning is shown and
                                                    ' the existing fit is left as it is.
                                                    If strHole = "0~0" And strShaft = "0~0" Then
                                                        MessageBox.Show("Für Toleranz Typ 8 und 9 eine Wert darf nich '0~0' sein!")

                                                    End If

                                                    If strHole <> "0~0" And strShaft = "0~0" Then
                                                        lstNestSw.Items.Add("  bolHoleFit = " & swDimTol.SetFitValues(strHole, Nothing))
                                                    End If

                                                    If strHole = "0~0" And strShaft <> "0~0" Then
                                                        lstNestSw.Items.Add("  bolHoleFit = " & swDimTol.SetFitValues(Nothing, strShaft))
                                                    End If

                                            End Select

                                            ' Display style and parentheses are applied for every
                                            ' tolerance type, including the ones whose values were
                                            ' just reset.
                                            swDimTol.FitDisplayStyle = intModeStyle
                                            swDimTol.ShowParenthesis = bolshowparentheses

                                        End If
                                    End If
                                End If
                            Next
                        Next
                    End If
                End If
            Next


            ' The redraw, deselection and rebuild make the changed tolerances visible; the
            ' selection is cleared only after all matches are processed.
            IswModel.GraphicsRedraw2()
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()

        Catch ex As Exception
            ' An exception stops the loops where it occurs, so dimensions already changed keep
            ' their new tolerance and the rest stay untouched.
            lstNestSw.Items.Add("BemassungToleranz: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub
End Class
End Namespace
