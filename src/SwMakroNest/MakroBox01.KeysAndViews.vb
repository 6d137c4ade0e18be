' Writes a sheet-metal kind code and thickness into SolidWorks custom properties, handles the
' Escape key, and gathers drawing views into shared arrays. ModDocArtAuto walks the model's
' feature tree to pick the kind code and thickness, reads the property names from a database
' table, then calls EigAdd3 for each configuration. GetViewsArray fills the shared arrays ArrViews
' and strBlatt in step, so each view index has its sheet name at the same index. Views come from
' the selection, the current sheet or every sheet. Both routines work on the shared IswModel, and
' ModDocArtAuto also branches on the shared ActDocTyp.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports System.Math
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.SqlTypes
Imports Devart.Data.SQLite
Imports System.Text.RegularExpressions

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

    '============================================================================================================
    '--------------------------------------Eigenschaften-------- ------------------------------------------
    Public Function EigAdd3(ByVal EigName As String, ByVal FieldType As Integer, ByVal EigWert As String, ByVal Oe As Integer, ByVal KonfName As String) As String

        ' Replaces one custom property on the configuration named KonfName. It returns the value
        ' read back after the write, not the status text built from Add3's result. On an exception
        ' it shows a message box and returns Nothing.
        Try
            'Set Properties
            Dim swConMgr As ConfigurationManager
            Dim vEigWert, vEigVal As String
            Dim felder As Integer
            Dim strErgebnis As String

            swConMgr = IswModel.ConfigurationManager

            ' "-x-" is what comes back if Get4 never fills the variables.
            vEigWert = "-x-"
            vEigVal = "-x-"

            Dim swCustProp As ICustomPropertyManager

            swCustProp = IswModel.Extension.CustomPropertyManager(KonfName)
            ' Deleting first means Add3 always creates a new property, so an older property with
            ' the same name but another type cannot block the write.
            swCustProp.Delete2(EigName)
            felder = swCustProp.Add3(EigName, FieldType, EigWert, Oe)
            ' Get4 with False reads the cached resolved value into vEigVal. That becomes the
            ' result, so the caller sees the evaluated text rather than the raw EigWert.
            swCustProp.Get4(EigName, False, vEigWert, vEigVal)

            strErgebnis = "-x- "

            If (felder = 0) Then
                strErgebnis = "Success"
            End If

            If (felder = 1) Then
                strErgebnis = "Failed to add the custom property"
            End If

            If (felder = 2) Then
                strErgebnis = "Existing custom property with the same name has a " _
                    & "different type"
            End If

            If (felder = 3) Then
                strErgebnis = "Specified value of the custom property does Not match " _
                    & "the specified type"
            End If

            EigAdd3 = vEigVal

            Exit Function
        Catch ex As Exception
            MessageBox.Show("EigAdd3:  " & ex.Message)
            EigAdd3 = Nothing
        End Try

    End Function

    Private Sub MyForm_KeyDown(ByVal sender As Object,
        ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        Try
            ' Only Escape reacts. Answering Yes calls Application.Exit, which ends the whole
            ' application, not just this form.
            If e.KeyCode = Keys.Escape Then
                If MsgBox("Do you want to exit?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                    Application.Exit()
                End If
            End If
            Exit Sub
        Catch ex As Exception
            MessageBox.Show("Form1_keydown:  " & ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Sorts a part or assembly into a sheet-metal kind and writes the kind and the thickness in
    ''' millimetres as text properties on every configuration. The property names come from
    ''' tblMakroKetteCommandEnum rows for MaccCommName. It then logs the result to lstNestSw.
    ''' </summary>
    Private Sub ModDocArtAuto(ByVal MaccCommName As String)
        '***************************************************************************
        '           Part - Flächenmodell automatich erkennen
        ' 
        '****************************************************************************
        ActivatedDoc(lstNestSw)
        Dim dblBlechDicke As Double
        Dim ArrKettePar As Array
        Dim ArrEnumWert As Array
        Dim ArrEnumBool As Array
        Dim swFeat As IFeature
        Dim SubFeat As IFeature
        Dim swFeatBase As IBaseFlangeFeatureData
        Dim swFeatAr() As IFeature
        Dim ConfCount As Integer
        Dim ArrConfNm() As String
        Dim CK As Integer
        Dim lngDickeL As Long
        Dim strEigName, strBuff, strBuff01 As String

        If ActDocTyp = swDocumentTypes_e.swDocDRAWING Then
            MessageBox.Show("Nicht für SLDDRW !!!")

        Else
            ' *********   Baugruppen - automatich erkennen   ********
            swFeat = IswModel.FirstFeature         ' erste Feature im FeatureManager
            ReDim swFeatAr(0)
            ' A thickness of 0 also means "no base flange seen yet", so only the first
            ' SMBaseFlange supplies the thickness.
            dblBlechDicke = 0.0

            strBuff01 = "-x-"
            ' The kind code is "-x-" when no sheet-metal feature is found, "LT" at the first base
            ' flange, and "LKT" once any of the four listed feature types has a SketchBend or
            ' OneBend sub-feature. Because "LT" is set when the base flange is reached, an "LKT"
            ' found on an earlier feature would be replaced.
            Do Until IsNothing(swFeat)

                If swFeat.GetTypeName2 = "SMBaseFlange" And dblBlechDicke = 0 Then
                    strBuff01 = "LT"
                    strEigName = swFeat.Name
                    swFeatBase = swFeat.IGetDefinition
                    dblBlechDicke = swFeatBase.Thickness
                    ' Assigning a Double to a Long rounds to the nearest whole number, with ties
                    ' to even. For example, 0.00150000004 m becomes 1500 and then 0.0015 again,
                    ' which trims floating-point noise to six decimals.
                    lngDickeL = dblBlechDicke * 1000000
                    dblBlechDicke = lngDickeL / 1000000
                End If
                If swFeat.GetTypeName2 = "SMBaseFlange" Or
                  swFeat.GetTypeName2 = "EdgeFlange" Or
                  swFeat.GetTypeName2 = "FlattenBends" Or
                  swFeat.GetTypeName2 = "ProcessBends" Then

                    SubFeat = swFeat.GetFirstSubFeature

                    Do Until IsNothing(SubFeat)
                        If SubFeat.GetTypeName2 = "SketchBend" Or
                            SubFeat.GetTypeName2 = "OneBend" Then
                            strBuff01 = "LKT"
                        End If
                        SubFeat = SubFeat.GetNextSubFeature
                    Loop
                End If

                swFeat = swFeat.GetNextFeature 'für Teile und Baugruppen
            Loop

            ' All three reads use the same table, filter and ordering column, but only ArrEnumWert
            ' is used below. Its element 0 names the kind property and element 1 names the
            ' thickness property, so a sheet-metal result needs at least two rows for this
            ' command.
            ArrKettePar = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "Enum", "MaccComm", MaccCommName, "-x-", "-x-", "ID")
            ArrEnumWert = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumWert", "MaccComm", MaccCommName, "-x-", "-x-", "ID")
            ArrEnumBool = ArrayFillAlles(ConnString, "tblMakroKetteCommandEnum", "EnumBool", "MaccComm", MaccCommName, "-x-", "-x-", "ID")


            ArrConfNm = Nothing
            ConfCount = 0

            Select Case ActDocTyp

                Case 1, 2       'Teile und Baugruppen
                    ' The extra "" slot at index ConfCount makes the loop below run ConfCount + 1
                    ' times. For example, two configurations give names at indexes 0 and 1, with
                    ' "" at index 2.
                    ArrConfNm = IswModel.GetConfigurationNames
                    ConfCount = ArrConfNm.GetUpperBound(0) + 1
                    ReDim Preserve ArrConfNm(ConfCount)
                    ArrConfNm(ConfCount) = "" 'Default setting
                Case 3
                    ReDim Preserve ArrConfNm(0)
                    ArrConfNm(0) = ""
                Case Else
                    MessageBox.Show("Dokument Typ unbekant !!!")

            End Select

            For CK = 0 To ConfCount
                ' Field type 30 is the text type of swCustomInfoType_e. The add option does not
                ' matter here because EigAdd3 deletes the property before adding it.
                strBuff = EigAdd3(ArrEnumWert(0), 30, strBuff01, 0, ArrConfNm(CK))

                If strBuff01 = "LT" Or strBuff01 = "LKT" Then
                    ' The thickness in metres times 1000 gives millimetres. It is turned into a
                    ' string implicitly using the current culture, so 0.0015 becomes "1.5", or
                    ' "1,5" under a German culture. No thickness is written when the kind stays
                    ' "-x-".
                    strBuff = EigAdd3(ArrEnumWert(1), 30, dblBlechDicke * 1000, 0, ArrConfNm(CK))
                End If
            Next

            lstNestSw.Items.Add("******************* ModDocArtAuto ********************************* ")
            lstNestSw.Items.Add("Modell Dokument Art  = " & strBuff01)
            lstNestSw.Items.Add("dblBlechDicke = " & dblBlechDicke)
            lstNestSw.Items.Add("******************* ModDocArtAuto ********************************* ")
            lstNestSw.Items.Add("")
            ' Selecting the last entry scrolls the list to the newest log line.
            lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1

        End If

    End Sub

    ''' <summary>
    ''' strBereich picks where the views come from: "Ansicht" takes the selected views, "Blatt" the
    ''' visible views of the current sheet, and "Dokument" the visible views of every sheet. The
    ''' results go into ArrViews and strBlatt for later use. The routine treats IswModel as a
    ''' drawing.
    ''' </summary>
    Private Sub GetViewsArray(ByVal strBereich As String)
        'Bereiche:  "Blatt"   Ansicht ist egal, es wird das ganze Blatt genommen
        '           "Ansicht"  Alle selektierte Ansichten
        '           "Dokument" Alle Blätter und Ansichten (ausser hidden)
        '--------------------------------------------------------------------------
        Try
            Dim objView As IView                   ' Eine Zeichnungsansicht
            Dim nCount As Integer
            Dim objBuff As Object
            Dim lngSelectType As Long
            Dim ArrSelect() As String
            Dim SelMngr As ISelectionMgr
            Dim AktBlatt As ISheet
            Dim i As Integer
            Dim BomFeat As IBomFeature
            '
            Dim SheetNum As Integer
            Dim SheetName As String
            Dim ArrSheets As Object

            ' These shared fields keep the chosen mode and the sheet that was active at the start
            ' for code that runs afterwards.
            strBereichPub = strBereich                  'Blatt / Ansicht / Bemaßung/ Model / Dokument

            IswDrawing = IswModel               ' Ist das Model Drawing-Document
            AktBlatt = CObj(IswModel).GetCurrentSheet
            strBlattAkt = AktBlatt.GetName            'Name des aktuelle Blattes

            objView = CObj(IswModel).ActiveDrawingView
            SelMngr = IswModel.SelectionManager
            Dim objBuff1 As Object

            nCount = -1
            ReDim ArrSelect(0)

            ' Each selection of type 97 is read as a BOM feature and logged. If several are
            ' selected, the last one sets strBomName.
            For i = 1 To SelMngr.GetSelectedObjectCount2(0)
                lngSelectType = SelMngr.GetSelectedObjectType3(i, -1)

                If lngSelectType = 97 Then                   ' Bom
                    BomFeat = SelMngr.GetSelectedObject(i)
                    strBomName = BomFeat.Name  'KONF-Name
                    lstNestSw.Items.Add("BomFeature Selected:   " & strBomName)
                End If

            Next

            ' Both arrays are seeded with the active view and the current sheet. Each branch
            ' restarts nCount at -1, so the first view it finds overwrites slot 0. If none is
            ' found, the seed is all the arrays hold, and any other strBereich value also returns
            ' only the seed.
            ReDim Preserve ArrViews(0)              'First-View's Structur
            ArrViews(0) = objView

            ReDim Preserve strBlatt(0)
            strBlatt(0) = AktBlatt.GetName
            '---------------------------------------------
            '--------------------------------------------
            Select Case strBereich
                Case "Ansicht"
                    'Alles selektierte Ansichten----------------------------------------------------------------
                    '******************************************************************************************
                    For i = 1 To SelMngr.GetSelectedObjectCount2(0)
                        lngSelectType = SelMngr.GetSelectedObjectType3(i, -1)

                        ' Both arrays grow together so that indexes stay paired. Every selected
                        ' view is tagged with the current sheet's name.
                        If lngSelectType = swSelectType_e.swSelDRAWINGVIEWS Then               ' Eine Zeichnungsansicht ist selektiert
                            nCount = nCount + 1
                            ReDim Preserve ArrViews(nCount)                  ' die Größe eine Array-Elemen anpassen
                            ReDim Preserve strBlatt(nCount)
                            objBuff = SelMngr.GetSelectedObject(i)
                            ArrViews(nCount) = objBuff               ' die Ansichten-Struktur hinzufügen
                            strBlatt(nCount) = AktBlatt.GetName
                        End If

                    Next 'I

                Case "Blatt"
                    'Alle Ansichten auf dem aktuellen Pagine----------------------------------------------------------------
                    '******************************************************************************************

                    If (IsNothing(AktBlatt)) Then
                        MessageBox.Show("Keine Blatt selected!!!")
                        Me.Cursor = Cursors.Default
                        Exit Sub
                    End If
                    objBuff = AktBlatt.GetViews
                    ' A sheet without views gives Nothing.
                    If objBuff Is Nothing Then objBuff = New Object() {}
                    nCount = -1

                    For Each objBuff1 In objBuff
                        objView = objBuff1

                        ' Views that are not visible are skipped and take no index.
                        If objView.GetVisible Then       'wenn die Ansicht visible (aktiv auf dem Pagine) ist
                            nCount = nCount + 1            'erhöhung comptuer
                            ReDim Preserve ArrViews(nCount)   'die Größe eine Array-Elemen anpassen
                            ReDim Preserve strBlatt(nCount)
                            ArrViews(nCount) = objView      'die Ansichten-Struktur hinzufügen
                            strBlatt(nCount) = AktBlatt.GetName
                        End If
                    Next 'objBuff1

                Case "Dokument"
                    'All Pagine und Ansichten (ausser hidden)--------------------------------------------------------------------

                    nCount = -1
                    ArrSheets = IswDrawing.GetSheetNames

                    For SheetNum = 0 To UBound(ArrSheets)
                        SheetName = ArrSheets(SheetNum)
                        ' Activating each sheet in turn leaves the last sheet active when the loop
                        ' ends. strBlattAkt still names the sheet that was active at the start.
                        IswDrawing.ActivateSheet(ArrSheets(SheetNum))
                        AktBlatt = IswDrawing.Sheet(ArrSheets(SheetNum))

                        objBuff = AktBlatt.GetViews
                        If objBuff Is Nothing Then objBuff = New Object() {}

                        For Each objBuff1 In objBuff
                            objView = objBuff1

                            If objView.GetVisible Then       'wenn die Ansicht visible (aktiv auf dem Pagine) ist
                                nCount = nCount + 1            'erhöhung comptuer
                                ReDim Preserve ArrViews(nCount)   'die Größe eine Array-Elemen anpassen
                                ReDim Preserve strBlatt(nCount)
                                ArrViews(nCount) = objView      'die Ansichten-Struktur hinzufügen
                                strBlatt(nCount) = AktBlatt.GetName
                            End If
                        Next 'objBuff1
                    Next 'SheetName

            End Select

        Catch ex As Exception
            ' Errors are only logged, so the arrays keep whatever was filled before the failure.
            lstNestSw.Items.Add("GetViewsArray: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub

End Class
End Namespace
