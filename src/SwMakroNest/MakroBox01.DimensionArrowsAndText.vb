' Applies batch edits to the display dimensions of the active drawing: arrowhead style, the text
' parts of a dimension, or text centering. Each sub reads its settings from parallel name and
' value arrays by matching fixed key names. It then walks ArrViews, using strBlatt as the matching
' list of sheet names, activating each sheet and view in turn and editing that view's display
' dimensions. When only selected dimensions are targeted, their selection names are gathered from
' the selection manager first and GetViewsArray is called before the walk; each view's dimensions
' are then matched against those names. Errors are written to lstNestSw instead of being raised.
Imports SolidWorks.Interop.swconst
Imports SolidWorks.Interop.sldworks
Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits Form

#Region "Bemassung Pfeile"
    ''' <summary>
    ''' Sets the arrowhead style either on every dimension in the listed views or, when Bereich is
    ''' "Bemassung", only on selected ones. For a repeated key the last value wins, because the loop
    ''' keeps overwriting. Example: values "False", "Bemassung", "2" and "3" for UseDoc, Bereich,
    ''' Arrow1 and Arrow2 lead to SetArrowHeadStyle2(False, 2, 3) on the selected dimensions only.
    ''' </summary>
    Private Sub BemassungPfeileTyp(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        ' The drawing check comes first because IswModel is assigned to the drawing interface
        ' next; for any other document type the sub only logs and returns.
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        IswDrawing = IswModel
        ' strBlatt and ArrViews must already be set on entry, even in Bemassung mode, which calls
        ' GetViewsArray later.
        If IsNothing(strBlatt) = True Or IsNothing(ArrViews) = True Or IsNothing(ArrEnumName) = True Or IsNothing(ArrEnumWert) = True Or IsNothing(ArrEnumbol) = True Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        Try
            Dim strAlleBemassung As String = ""
            Dim strPfeilpfeil1 As String = ""
            Dim strPfeilpfeil2 As String = ""
            Dim strPfeilpfeil3 As String = ""
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "UseDoc" Then
                    strAlleBemassung = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Bereich" Then
                    strPfeilpfeil3 = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Arrow1" Then
                    strPfeilpfeil1 = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Arrow2" Then
                    strPfeilpfeil2 = ArrEnumWert(i)
                End If
            Next
            ' Any UseDoc value other than exactly "True", including a missing key, leaves the flag
            ' at its default of False.
            Dim boolAlledimen As Boolean
            If strAlleBemassung = "True" Then
                boolAlledimen = True
            End If
            If strAlleBemassung = "False" Then
                boolAlledimen = False
            End If
            ' A missing Arrow key leaves an empty string, which CInt rejects with an exception;
            ' the Catch then logs it before any dimension has been touched.
            Dim int1 As Integer = CInt(strPfeilpfeil1)
            Dim int2 As Integer = CInt(strPfeilpfeil2)
            Dim name() As String = Nothing
            ' Selected dimension names are captured before any sheet or view is activated, so the
            ' later match depends only on the name strings.
            If strPfeilpfeil3 = "Bemassung" Then
                Dim swSelMgr As ISelectionMgr
                swSelMgr = CType(IswModel.SelectionManager, ISelectionMgr)
                Dim iSelDim As Integer = -1
                Dim names(0) As String
                Dim type As Long
                For i As Integer = 1 To swSelMgr.GetSelectedObjectCount2(0)
                    type = swSelMgr.GetSelectedObjectType3(i, -1)
                    If type = swSelectType_e.swSelDIMENSIONS Then
                        iSelDim += 1
                        ' name grows by one slot per selected dimension and stays Nothing when
                        ' none is selected, in which case the Bemassung branch below changes
                        ' nothing.
                        ReDim Preserve name(iSelDim)
                        name(iSelDim) = CStr(swSelMgr.GetSelectedObject(i).GetNameForSelection())
                    End If
                Next i
                ' GetViewsArray("Dokument") is called only in this mode; otherwise ArrViews and
                ' strBlatt are used exactly as they were on entry.
                GetViewsArray("Dokument")
            End If
            Dim swView As IView
            Dim swDispDim As IDisplayDimension
            Dim MyDimsOnView As Object
            ' strBlatt(i) must name the sheet of ArrViews(i), so both arrays need the same length
            ' and order; a view that fails to activate is skipped.
            For i As Integer = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(i))
                If IswDrawing.ActivateView(ArrViews(i).GetName2) = True Then
                    swView = IswDrawing.ActiveDrawingView
                    MyDimsOnView = swView.GetDisplayDimensions
                    ' A view without dimensions returns Nothing, which UBound cannot take, so that
                    ' view is skipped.
                    If IsNothing(MyDimsOnView) Then
                        Continue For
                    End If
                    For ii As Integer = 0 To UBound(MyDimsOnView)
                        swDispDim = MyDimsOnView(ii)
                        If strPfeilpfeil3 = "Bemassung" Then
                            If Not IsNothing(name) Then
                                For j As Integer = 0 To name.GetUpperBound(0)
                                    ' A dimension is matched only when its selection name is
                                    ' exactly equal to one of the captured names.
                                    If name(j) = swDispDim.GetNameForSelection Then
                                        If IsNothing(swDispDim) = False Then
                                            swDispDim.SetArrowHeadStyle2(boolAlledimen, int1, int2)
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            ' Outside Bemassung mode, every display dimension of each listed view
                            ' gets the same style.
                            swDispDim.SetArrowHeadStyle2(boolAlledimen, int1, int2)
                        End If
                    Next 'Dimension
                End If
            Next
            '-------------------------------------------------
            IswDrawing.ActivateSheet(strBlattAkt)
            ' The selection is cleared and the drawing is rebuilt once after all edits, not once
            ' per dimension.
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()
        Catch ex As Exception
            lstNestSw.Items.Add("BemassungTextZentrierent: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub
#End Region
#Region "Bemassung  Text "
    ''' <summary>
    ''' Writes text parts on selected dimensions only; unlike the other two subs, it has no mode
    ''' that edits all dimensions. Nur Text, Prefix, Suffix and Text oben each go to their own
    ''' SetText index, and Text unten goes to SetLowerText.
    ''' </summary>
    Private Sub BemassungText(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        IswDrawing = IswModel
        If IsNothing(strBlatt) = True Or IsNothing(ArrViews) = True Or IsNothing(ArrEnumName) = True Or IsNothing(ArrEnumWert) = True Or IsNothing(ArrEnumbol) = True Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        Try
            Dim strAlleBemassung As String = ""
            Dim strPrefix As String = ""
            Dim strSuffix As String = ""
            Dim strText_oben As String = ""
            Dim strText_unten As String = ""
            ' A value of exactly "0~0" marks a field to be left untouched. A key missing from the
            ' arrays leaves its field as an empty string, which is not the marker, so that text
            ' part is set to empty.
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Nur Text" Then
                    strAlleBemassung = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Prefix" Then
                    strPrefix = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Suffix" Then
                    strSuffix = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Text oben" Then
                    strText_oben = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Text unten" Then
                    strText_unten = ArrEnumWert(i)
                End If
            Next
            Dim swView As IView
            Dim name() As String = Nothing
            Dim swDisp As IDisplayDimension
            Dim objs As Object
            Dim type As Long
            Dim names() As String
            Dim swSelMgr As ISelectionMgr
            swSelMgr = CType(IswModel.SelectionManager, ISelectionMgr)
            Dim iSelDim As Integer = -1
            ReDim names(0)
            ' The selection is read before GetViewsArray and before any activation, so the names
            ' reflect what the user picked when the sub started.
            For i As Integer = 1 To swSelMgr.GetSelectedObjectCount2(0)
                type = swSelMgr.GetSelectedObjectType3(i, -1)
                If type = swSelectType_e.swSelDIMENSIONS Then
                    iSelDim += 1
                    ReDim Preserve name(iSelDim)
                    name(iSelDim) = CStr(swSelMgr.GetSelectedObject(i).GetNameForSelection())
                End If
            Next
            ' iSelDim still at -1 means no dimension is selected, so the method stops before any sheet
            ' or view is activated.
            If iSelDim = -1 Then
                lstNestSw.Items.Add("Keine Bemaßungen ausgewählt !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
                Exit Sub
            End If
            ' GetViewsArray("Blatt") runs only after at least one dimension was found, so the
            ' early exit above leaves the view arrays unchanged.
            GetViewsArray("Blatt")
            For i As Integer = 0 To ArrViews.GetUpperBound(0)
                ' Sheet and view activation follows the same parallel-array rule as in
                ' BemassungPfeileTyp: strBlatt(i) is the sheet of ArrViews(i).
                IswDrawing.ActivateSheet(strBlatt(i))
                If IswDrawing.ActivateView(ArrViews(i).GetName2) = True Then
                    swView = IswDrawing.ActiveDrawingView
                    objs = swView.GetDisplayDimensions
                    If IsNothing(objs) Then
                        Continue For
                    End If
                    For ii As Integer = 0 To UBound(objs)
                        swDisp = objs(ii)
                        If Not IsNothing(name) Then
                            For j As Integer = 0 To name.GetUpperBound(0)
                                '--------------------------------ausgwaehlt bemeassung
                                If name(j) = swDisp.GetNameForSelection Then
                                    If IsNothing(swDisp) = False Then
                                        ' Example: with Prefix "M" and every other value "0~0",
                                        ' only SetText(1, "M") is called and the remaining text
                                        ' parts keep their content.
                                        If strAlleBemassung = "0~0" Then
                                        Else
                                            swDisp.SetText(0, strAlleBemassung)
                                        End If
                                        If strPrefix = "0~0" Then
                                        Else
                                            swDisp.SetText(1, strPrefix)
                                        End If
                                        If strSuffix = "0~0" Then
                                        Else
                                            swDisp.SetText(2, strSuffix)
                                        End If
                                        If strText_oben = "0~0" Then
                                        Else
                                            swDisp.SetText(3, strText_oben)
                                        End If
                                        If strText_unten = "0~0" Then
                                        Else
                                            swDisp.SetLowerText(strText_unten)
                                        End If
                                    End If
                                End If
                            Next
                        End If
                    Next 'Dimension
                End If
            Next
            ' Selection is cleared and one rebuild follows all text edits.
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()
        Catch ex As Exception
            lstNestSw.Items.Add("BemassungText: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub
#End Region
#Region "Bemassung Text   BemassungTextZentrieren"
    ''' <summary>
    ''' Switches CenterText either on every dimension of the listed views or, when Bereich is
    ''' "Bemassung", only on the selected ones. It follows the same flow as BemassungPfeileTyp but
    ''' reads only the keys Bereich and Zentriert.
    ''' </summary>
    Private Sub BemassungTextZentrieren(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        IswDrawing = IswModel
        If IsNothing(strBlatt) = True Or IsNothing(ArrViews) = True Or IsNothing(ArrEnumName) = True Or IsNothing(ArrEnumWert) = True Or IsNothing(ArrEnumbol) = True Then
            lstNestSw.Items.Add("strBlat or ArrViews ist nothing !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If
        Try
            Dim strAlleBemassung As String = ""
            Dim strBereich As String = ""
            For i As Integer = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(i) = "Bereich" Then
                    strBereich = ArrEnumWert(i)
                End If
                If ArrEnumName(i) = "Zentriert" Then
                    strAlleBemassung = ArrEnumWert(i)
                End If
            Next
            ' Only a Zentriert value of exactly "True" turns centering on. Any other value,
            ' including a missing key, sets CenterText to False on each dimension that is reached.
            Dim boolzentrieren As Boolean
            If strAlleBemassung = "True" Then
                boolzentrieren = True
            End If
            Dim name() As String = Nothing
            ' As in BemassungPfeileTyp, the selected names are gathered before any activation; if
            ' nothing is selected, name stays Nothing and no dimension is changed in this mode.
            If strBereich = "Bemassung" Then
                Dim swSelMgr As ISelectionMgr
                swSelMgr = CType(IswModel.SelectionManager, ISelectionMgr)
                Dim iSelDim As Integer = -1
                Dim names(0) As String
                Dim type As Long
                For i As Integer = 1 To swSelMgr.GetSelectedObjectCount2(0)
                    type = swSelMgr.GetSelectedObjectType3(i, -1)
                    If type = swSelectType_e.swSelDIMENSIONS Then
                        iSelDim += 1
                        ReDim Preserve name(iSelDim)
                        name(iSelDim) = CStr(swSelMgr.GetSelectedObject(i).GetNameForSelection())
                    End If
                Next i
                ' In Bemassung mode the view list comes from GetViewsArray("Dokument"); in the
                ' other mode the arrays present on entry are walked as they are.
                GetViewsArray("Dokument")
            End If
            Dim swView As IView
            Dim swDispDim As IDisplayDimension
            Dim MyDimsOnView As Object
            ' Each listed view is activated on its own sheet from strBlatt; views that fail to
            ' activate or that hold no dimensions are skipped.
            For i As Integer = 0 To ArrViews.GetUpperBound(0)
                IswDrawing.ActivateSheet(strBlatt(i))
                If IswDrawing.ActivateView(ArrViews(i).GetName2) = True Then
                    swView = IswDrawing.ActiveDrawingView
                    MyDimsOnView = swView.GetDisplayDimensions
                    If IsNothing(MyDimsOnView) Then
                        Continue For
                    End If
                    For ii As Integer = 0 To UBound(MyDimsOnView)
                        swDispDim = MyDimsOnView(ii)
                        If strBereich = "Bemassung" Then
                            If Not IsNothing(name) Then
                                For j As Integer = 0 To name.GetUpperBound(0)
                                    If name(j) = swDispDim.GetNameForSelection Then
                                        If IsNothing(swDispDim) = False Then
                                            swDispDim.CenterText = boolzentrieren
                                        End If
                                    End If
                                Next
                            End If
                        Else
                            ' Outside Bemassung mode, every display dimension in each listed view
                            ' receives the same centering value.
                            swDispDim.CenterText = boolzentrieren
                        End If
                    Next 'Dimension
                End If
            Next
            '-------------------------------------------------
            IswDrawing.ActivateSheet(strBlattAkt)
            ' strBlattAkt is made the active sheet again above; the selection is then cleared and
            ' the drawing rebuilt once.
            IswModel.ClearSelection2(True)
            IswModel.EditRebuild3()
        Catch ex As Exception
            lstNestSw.Items.Add("BemassungTextZentrierent: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub
#End Region
End Class
End Namespace
