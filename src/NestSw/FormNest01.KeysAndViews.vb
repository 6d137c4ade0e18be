' Writes a sheet-metal classification and thickness into a SolidWorks model's custom properties
' and collects drawing views for later processing. ModDocArtAuto calls ActivatedDoc first and then
' relies on ActDocTyp and IswModel. It walks the feature tree to decide between "LT" and "LKT". It
' then writes the results through EigAdd3 into every configuration and into the document-level
' set, using property names read from the database. GetViewsArray fills the shared parallel arrays
' ArrViews and strBlatt for a chosen range and records a selected BOM in strBomName. Progress and
' errors go to the lstNestSw list.
Imports System.Data.SqlClient
Imports System.Data.SQLite
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Namespace NestSw
Partial Public Class FormNest01
    Inherits Form

    ''' <summary>
    ''' Replaces a property in configuration KonfName and returns its evaluated value from Get4. It
    ''' returns Nothing after showing a message if any call throws.
    ''' </summary>
    Function EigAdd3(ByVal EigName As String, ByVal FieldType As Integer, ByVal EigWert As String, ByVal Oe As Integer, ByVal KonfName As String) As String
        Try

            Dim CusPrpMgr As ICustomPropertyManager
            Dim ConfMng As ConfigurationManager = IswModel.ConfigurationManager
            Dim strval As String = "-x-"
            Dim strres As String = "-x-"
            CusPrpMgr = IswModel.Extension.CustomPropertyManager(KonfName)
            ' With option 0, Add3 only adds a property that does not exist yet, so this Delete2 is
            ' what lets a new value replace an old one, even one of a different type.
            CusPrpMgr.Delete2(EigName)
            Dim Stat As Integer = CusPrpMgr.Add3(EigName, FieldType, EigWert, Oe)
            ' The False argument asks for the current rather than cached value, and strres
            ' receives the resolved text, which is what the caller gets back.
            CusPrpMgr.Get4(EigName, False, strval, strres)
            Dim AddEigMessage As String = "-x- "
            If Stat = 0 Then
                AddEigMessage = "Success"
            End If
            If Stat = 1 Then
                AddEigMessage = "Failed to add the custom property"
            End If
            If Stat = 2 Then
                AddEigMessage = "Existing custom property with the same name has a different type"
            End If
            If Stat = 3 Then
                AddEigMessage = "Specified value of the custom property does Not match the specified type"
            End If

            Return strres
        Catch ex As Exception
            MessageBox.Show("EigAdd3:  " & ex.Message)
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Escape asks for confirmation and ends the whole application on Yes. The form receives keys
    ''' aimed at focused child controls only when KeyPreview is set.
    ''' </summary>
    Private Sub MyForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            If (e.KeyCode = Keys.Escape) Then
                Dim result As MsgBoxResult = MsgBox("Do you want to exit?", MsgBoxStyle.YesNo)
                If result = MsgBoxResult.Yes Then Application.Exit()


            End If
        Catch ex As Exception
            MessageBox.Show("Form1_keydown:  " & ex.Message)
        End Try
    End Sub
    Private Sub ModDocArtAuto(MaccCommName As String)
        ActivatedDoc(lstNestSw)
        ' Drawings carry no sheet-metal features, so only parts and assemblies continue.
        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nicht für SLDDRW !!!")
            Exit Sub
        End If
        ' --------------------------------------------------------------------------------------------
        Dim myBendFeature As IFeature
        myBendFeature = IswModel.FirstFeature
        Dim nGetFirstSubFeature As IFeature
        Dim myFeat(0) As IFeature
        Dim dblBlechDicke As Double = 0
        Dim pBaseFlangeFeat As IBaseFlangeFeatureData
        Dim lLongitude As Long
        Dim bomNameLST As String = "-x-"
        Dim strBaseFlangeName As String
        While Not IsNothing(myBendFeature)
            ' The thickness test makes only the first base flange count, because dblBlechDicke is
            ' non-zero afterward. The API gives metres, and the round trip through Long trims to
            ' six decimals, e.g. 0.0015000000001 becomes 1500, then 0.0015.
            If myBendFeature.GetTypeName2 = "SMBaseFlange" And dblBlechDicke = 0 Then
                bomNameLST = "LT"
                strBaseFlangeName = myBendFeature.Name
                pBaseFlangeFeat = myBendFeature.IGetDefinition
                dblBlechDicke = pBaseFlangeFeat.Thickness
                lLongitude = CType(dblBlechDicke * 1000000, Long)
                dblBlechDicke = lLongitude / 1000000

            End If

            ' Any SketchBend or OneBend sub-feature under these feature types upgrades the result
            ' to "LKT", and nothing sets it back. A bend without a base flange yields "LKT" with
            ' thickness 0.
            If myBendFeature.GetTypeName2 = "SMBaseFlange" Or myBendFeature.GetTypeName2 = "EdgeFlange" Or myBendFeature.GetTypeName2 = "FlattenBends" Or myBendFeature.GetTypeName2 = "ProcessBends" Then
                nGetFirstSubFeature = myBendFeature.GetFirstSubFeature
                While Not IsNothing(nGetFirstSubFeature)
                    If nGetFirstSubFeature.GetTypeName2 = "SketchBend" Or nGetFirstSubFeature.GetTypeName2 = "OneBend" Then
                        bomNameLST = "LKT"
                    End If
                    nGetFirstSubFeature = nGetFirstSubFeature.GetNextSubFeature
                End While
            End If
            myBendFeature = myBendFeature.GetNextFeature
        End While
        '------------------------GetEigEnumData------------------------
        Dim Enum01 As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", MaccCommName, "-x-", "-x-", "ID")
        ' EnumV01 is indexed 0 and 1 below, so the lookup for MaccCommName must return at least
        ' two property names in that order: type first, thickness second.
        Dim EnumV01 As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", MaccCommName, "-x-", "-x-", "ID")
        Dim EnumB01 As Array = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", MaccCommName, "-x-", "-x-", "ID")
        Dim strOName2 As String
        '-----------------------------ActiveConfiguration----------
        Dim strKname() As String = Nothing
        Dim lKcount As Integer = 0
        ' The values follow swDocumentTypes_e: 1 part, 2 assembly, 3 drawing. An empty name is
        ' appended because CustomPropertyManager("") addresses the file-level properties. For
        ' configurations {"Default","V2"}, lKcount is 2 and the loop runs over "Default", "V2" and
        ' "".
        Select Case ActDocTyp
            Case 1 'Part
                strKname = IswModel.GetConfigurationNames
                lKcount = strKname.GetUpperBound(0) + 1
                ReDim Preserve strKname(lKcount)
                strKname(lKcount) = ""
            Case 2 'Assembly
                strKname = IswModel.GetConfigurationNames
                lKcount = strKname.GetUpperBound(0) + 1
                ReDim Preserve strKname(lKcount)
                strKname(lKcount) = ""
            Case 3
                'Drawings
                ReDim Preserve strKname(0)
                strKname(0) = ""
            Case Else
                MessageBox.Show("Dokument Typ unbekant !!!")
        End Select
        For iii As Integer = 0 To lKcount
            ' Type 30 is the text property type, and option 0 relies on EigAdd3 having deleted the
            ' old entry.
            strOName2 = EigAdd3(CStr(EnumV01(0)), 30, bomNameLST, 0, strKname(iii))
            ' Thickness is written in millimetres, e.g. 0.0015 becomes "1.5", and only when a
            ' sheet-metal type was found.
            If bomNameLST = "LT" Or bomNameLST = "LKT" Then strOName2 = EigAdd3(CStr(EnumV01(1)), 30, CStr(dblBlechDicke * 1000), 0, strKname(iii))
        Next
        lstNestSw.Items.Add("******************* ModDocArtAuto ********************************* ")
        lstNestSw.Items.Add("Modell Dokument Art  = " & bomNameLST)
        lstNestSw.Items.Add("dblBlechDicke = " & CStr(dblBlechDicke))
        lstNestSw.Items.Add("******************* ModDocArtAuto ********************************* ")
        lstNestSw.Items.Add("")
        ' Selecting the last entry scrolls the log to the newest lines.
        lstNestSw.SelectedIndex = lstNestSw.Items.Count() - 1
    End Sub
    ''' <summary>
    ''' Fills ArrViews and strBlatt in step, so index i of both refers to the same view and its
    ''' sheet name. strBereich chooses selected views ("Ansicht"), visible views of the current
    ''' sheet ("Blatt") or visible views of all sheets ("Dokument").
    ''' </summary>
    Private Sub GetViewsArray(ByVal strBereich As String)
        Try
            strBereichPub = strBereich
            ' The drawing-only calls below assume the active model is a drawing.
            IswDrawing = IswModel
            Dim swSheet As ISheet = CObj(IswModel).GetCurrentSheet()
            strBlattAkt = swSheet.GetName
            Dim swView As IView = CObj(IswModel).ActiveDrawingView
            Dim swSelMgr As ISelectionMgr = IswModel.SelectionManager
            Dim lSelType As Long
            Dim iSelViewIdx As Integer = -1
            Dim strNames(0) As String
            Dim selObj As Object
            Dim selCount As Integer = swSelMgr.GetSelectedObjectCount2(0)
            Dim swBom As IBomFeature
            ' Selection indices are 1-based, and mark -1 matches any mark, so a selected BOM is
            ' found wherever it sits in the selection.
            For idx As Integer = 1 To selCount
                lSelType = swSelMgr.GetSelectedObjectType3(idx, -1)
                If lSelType = swSelectType_e.swSelBOMFEATURES Then
                    swBom = swSelMgr.GetSelectedObject(idx)
                    strBomName = swBom.Name
                    lstNestSw.Items.Add("BomFeature Selected:   " & strBomName)
                End If
            Next
            ' Shrinking to one element drops views from an earlier call. The active view stays at
            ' index 0 if nothing later overwrites it.
            ReDim Preserve ArrViews(0)
            ArrViews(0) = swView
            ReDim Preserve strBlatt(0)
            strBlatt(0) = swSheet.GetName
            Select Case strBereich
                Case "Ansicht"
                    Dim selCountViews As Integer = swSelMgr.GetSelectedObjectCount2(0)
                    ' Selected views are written from index 0 onward, replacing the default active
                    ' view. If no view is selected, the array keeps only the active view.
                    For idx As Integer = 1 To selCountViews
                        lSelType = swSelMgr.GetSelectedObjectType3(idx, -1)
                        If lSelType = swSelectType_e.swSelDRAWINGVIEWS Then
                            iSelViewIdx = iSelViewIdx + 1
                            ReDim Preserve ArrViews(iSelViewIdx)
                            ReDim Preserve strBlatt(iSelViewIdx)
                            selObj = swSelMgr.GetSelectedObject(idx)
                            ArrViews(iSelViewIdx) = selObj
                            strBlatt(iSelViewIdx) = swSheet.GetName
                        End If
                    Next
                Case "Blatt"
                    If IsNothing(swSheet) Then
                        MessageBox.Show("Keine Blatt selected!!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    Dim vSheetViews As Object = swSheet.GetViews
                    ' A sheet without views gives Nothing.
                    If vSheetViews Is Nothing Then vSheetViews = New Object() {}
                    Dim iSheetViewIdx As Integer = -1
                    For Each vView As Object In vSheetViews
                        swView = vView
                        ' Hidden views are skipped, so index positions count only visible views.
                        If swView.GetVisible Then
                            iSheetViewIdx = iSheetViewIdx + 1
                            ReDim Preserve ArrViews(iSheetViewIdx)
                            ArrViews(iSheetViewIdx) = swView
                            ReDim Preserve strBlatt(iSheetViewIdx)
                            strBlatt(iSheetViewIdx) = swSheet.GetName
                        End If
                    Next
                Case "Dokument"
                    Dim iDocViewIdx As Integer = -1
                    Dim vSheetNames As Object = IswDrawing.GetSheetNames
                    Dim vDocViews As Object
                    ' Each sheet is activated in turn before its views are read, so the last sheet
                    ' remains active after the loop.
                    For iSheet As Integer = 0 To UBound(vSheetNames)
                        IswDrawing.ActivateSheet(CStr(vSheetNames(iSheet)))
                        swSheet = IswDrawing.Sheet(CStr(vSheetNames(iSheet)))
                        vDocViews = swSheet.GetViews
                        If vDocViews Is Nothing Then vDocViews = New Object() {}
                        For Each vView As Object In vDocViews
                            swView = vView
                            If swView.GetVisible Then
                                ' The index runs on across sheets, so the views of all sheets end
                                ' up in one continuous array.
                                iDocViewIdx = iDocViewIdx + 1
                                ReDim Preserve ArrViews(iDocViewIdx)
                                ArrViews(iDocViewIdx) = swView
                                ReDim Preserve strBlatt(iDocViewIdx)
                                strBlatt(iDocViewIdx) = swSheet.GetName
                            End If
                        Next
                    Next
            End Select
        Catch ex As Exception
            ' Failures are only logged, so the arrays may hold a partial result.
            lstNestSw.Items.Add("GetViewsArray: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try
    End Sub

    End Class
End Namespace
