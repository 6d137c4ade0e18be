' Two handlers of the nesting form act on the SolidWorks document held in the shared form fields
' swApp, IswModel, ActDocTyp and ActDocNameExt, and log their progress into the list box
' lstNestSw. ExcludeFromCutListe walks the feature tree of a part, marks each non-empty cut-list
' folder as excluded from the cut list, and then rebuilds once. Eigenschaften reads a table of
' named settings, turns its flags into a list of configuration names and, for each name, builds a
' linked-property expression that it passes to EigAdd3. Both raise CommandInProgress while they
' work and lower it again on every exit path, including the exception handler.
Imports System.Data.SQLite
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Security.Permissions
Namespace NestSw
Partial Public Class FormNest01
    Inherits System.Windows.Forms.Form

    ' 18 Komposit-Bauteile aus Unterbaugruppen ausschließen
    Private Sub ExcludeFromCutListe(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ' Holds the current node while the pass walks the flat feature list from FirstFeature
        ' through GetNextFeature.
        Dim FeatureCutL As IFeature

        ' The cut-list folder behind the feature is obtained through GetSpecificFeature2 so that
        ' its body count can be read.
        Dim CutLFolder As BodyFolder
        Dim countBody As Integer

        '---------------------------------------------------------------------------------------------------------------------------
        ActivatedDoc(lstNestSw)
        '---------------------------------------------------------------------------------------------------------------------------
        Try
            ' CommandInProgress tells SolidWorks that an external application is driving a run of
            ' API calls; it is set once here and cleared on each exit below.
            Cursor = Cursors.WaitCursor
            If Not swApp.CommandInProgress = True Then swApp.CommandInProgress = True

            ' Cut-list folders exist only in part documents, so assemblies and drawings stop here
            ' after the cursor and the command flag are restored.
            If Not ActDocTyp = swDocumentTypes_e.swDocPART Then
                MessageBox.Show("Nur für SLDPRT !!!")
                Cursor = Cursors.Default
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Exit Sub
            End If

            FeatureCutL = IswModel.FirstFeature
            ' An empty feature tree ends the method without a rebuild.
            If FeatureCutL Is Nothing Then
                Cursor = Cursors.Default
                If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                Exit Sub
            End If
            Do While Not FeatureCutL Is Nothing
                ' Only features whose type name is exactly "CutListFolder" are changed; every
                ' other feature is stepped over.
                If FeatureCutL.GetTypeName2 = "CutListFolder" Then
                    CutLFolder = FeatureCutL.GetSpecificFeature2
                    countBody = CutLFolder.GetBodyCount
                    ' A folder with no bodies is skipped; the pass goes on with the next feature.
                    If countBody < 1 Then
                        FeatureCutL = FeatureCutL.GetNextFeature
                        Continue Do
                    End If
                    ' Each excluded folder is logged as three list entries, and the selection
                    ' moves to the last entry so the list scrolls to it.
                    lstNestSw.Items.Add("Feature name: " & FeatureCutL.Name)
                    lstNestSw.Items.Add("  Feature type: " & FeatureCutL.GetTypeName2)
                    lstNestSw.Items.Add("  ")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                    ' The exclusion is set on every folder first and takes effect through the
                    ' single rebuild after the loop.
                    FeatureCutL.ExcludeFromCutList = True
                End If
                FeatureCutL = FeatureCutL.GetNextFeature
            Loop

            ' The rebuild runs once after the whole pass rather than once per folder.
            IswModel.EditRebuild3()
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            Cursor = Cursors.Default
        Catch ex As Exception
            ' Any exception thrown during the pass lands here, so the rebuild is skipped while the
            ' flag and cursor are still restored.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("BlattAnsichtStueckliste: ::::::::::::::::::::::::::::::  " & ex.Message)
            Cursor = Cursors.Default
        End Try

    End Sub

    ' 02 Eigenschaften
    Private Sub Eigenschaften(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ' Settings start as empty strings, and the checks below treat only "0~0" as 'not set', so
        ' a key missing from the table counts as an empty value and not as "0~0".
        Dim EigKonfALL As String = ""
        Dim EigKonfDerive As String = ""
        Dim EigKonfUser As String = ""
        Dim EigKonfStand As String = ""
        Dim EigSpezialKonfStand As String = ""
        Dim EigKonfig As String = ""
        Dim EigName As String = ""
        Dim EigDataTyp As String = ""
        Dim EigText1 As String = ""
        Dim EigWert1 As String = ""
        Dim EigText2 As String = ""
        Dim EigWert2 As String = ""
        Dim EigText3 As String = ""
        Dim EigWert3 As String = ""
        Dim EigText4 As String = ""
        Dim EigWert4 As String = ""
        '------------------------------------------------------------------------------------------------------------
        Try
            If Not swApp.CommandInProgress = True Then swApp.CommandInProgress = True
            '--------------------------------------------------------------------------------------------------------
            Dim cc As Integer
            ' ArrEnumName and ArrEnumWert are parallel arrays: the key at index cc decides which
            ' setting receives the value at the same index. If a key appears twice, the later
            ' value wins, and unknown keys are ignored.
            For cc = 0 To ArrEnumName.GetUpperBound(0)
                If ArrEnumName(cc) = "Konfiguration-Alle" Then
                    EigKonfALL = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Konfiguration-abgeleitete" Then
                    EigKonfDerive = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Konfiguration-Benutzerdefiniert" Then
                    EigKonfUser = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Konfiguration-Standard" Then
                    EigKonfStand = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Abgeleitete-StandardSM-FLAT-PATTERN" Then
                    EigSpezialKonfStand = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Konfigurationen" Then
                    EigKonfig = ArrEnumWert(cc)
                End If

                If ArrEnumName(cc) = "Eigenschaften Name" Then
                    EigName = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "DataTyp" Then
                    EigDataTyp = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Text1" Then
                    EigText1 = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Wert1" Then
                    EigWert1 = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Text2" Then
                    EigText2 = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Wert2" Then
                    EigWert2 = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Text3" Then
                    EigText3 = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Wert3" Then
                    EigWert3 = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Text4" Then
                    EigText4 = ArrEnumWert(cc)
                End If
                If ArrEnumName(cc) = "Wert4" Then
                    EigWert4 = ArrEnumWert(cc)
                End If
            Next
            '---------------------------------------------------------------------------------------------------------
            Dim ArrConfigShReturn(0) As String
            Dim ArrConfigNameRe() As String
            Dim ArrConfigNameReCount As Integer
            Dim ArrTempS() As String
            Dim TempCounter As Integer

            ' All configuration names are fetched up front; they feed the derived and
            ' all-configurations options.
            ArrConfigNameRe = IswModel.GetConfigurationNames
            ' Holds the last filled index of ArrConfigShReturn and starts at -1, so the first
            ' ReDim Preserve keeps exactly one slot.
            ArrConfigNameReCount = -1

            ' ActDocTyp follows swDocumentTypes_e, where 1 and 2 are part and assembly, which
            ' carry configurations, and 3 is a drawing.
            Select Case ActDocTyp
                Case 1, 2
                    ' An explicit list is split on semicolons and copied in order, so "A;B" gives
                    ' {"A","B"} with a count of 1. "0~0" means there is no list, and "AktKonf" is
                    ' handled at the end.
                    If Not EigKonfig = "0~0" And Not EigKonfig = "AktKonf" Then
                        ArrTempS = Split(EigKonfig, ";")
                        For TempCounter = 0 To ArrTempS.GetUpperBound(0)
                            ArrConfigNameReCount = ArrConfigNameReCount + 1
                            ReDim Preserve ArrConfigShReturn(ArrConfigNameReCount)
                            ArrConfigShReturn(ArrConfigNameReCount) = ArrTempS(TempCounter)
                        Next
                    End If
                    ' The flat-pattern, Standard and empty-name entries are appended after the
                    ' explicit list in this fixed order, each only when its flag is exactly
                    ' "True".
                    If EigSpezialKonfStand = "True" Then 'StandardSM-FLAT-PATTERN
                        ArrConfigNameReCount = ArrConfigNameReCount + 1
                        ReDim Preserve ArrConfigShReturn(ArrConfigNameReCount)
                        ArrConfigShReturn(ArrConfigNameReCount) = "StandardSM-FLAT-PATTERN"
                    End If
                    If EigKonfStand = "True" Then 'Standard
                        ArrConfigNameReCount = ArrConfigNameReCount + 1
                        ReDim Preserve ArrConfigShReturn(ArrConfigNameReCount)
                        ArrConfigShReturn(ArrConfigNameReCount) = "Standard"
                    End If
                    If EigKonfUser = "True" Then 'Undefiniert
                        ArrConfigNameReCount = ArrConfigNameReCount + 1
                        ReDim Preserve ArrConfigShReturn(ArrConfigNameReCount)
                        ArrConfigShReturn(ArrConfigNameReCount) = ""
                    End If

                    If EigKonfDerive = "True" Then 'Abgeleitet
                        Dim singleConf As Configuration
                        Dim i As Integer
                        For i = 0 To ArrConfigNameRe.GetUpperBound(0)
                            singleConf = IswModel.GetConfigurationByName(ArrConfigNameRe(i))
                            If singleConf.IsDerived = True Then
                                ' StandardSM-FLAT-PATTERN is left out here, so it can be added
                                ' only through its own flag above.
                                If Not ArrConfigNameRe(i) = "StandardSM-FLAT-PATTERN" Then
                                    ArrConfigNameReCount = ArrConfigNameReCount + 1
                                    ReDim Preserve ArrConfigShReturn(ArrConfigNameReCount)
                                    ArrConfigShReturn(ArrConfigNameReCount) = ArrConfigNameRe(i)
                                End If
                            End If
                        Next i
                    End If

                    ' This option discards everything collected so far and uses the full name
                    ' array instead.
                    If EigKonfALL = "True" Then
                        ArrConfigShReturn = ArrConfigNameRe
                    End If

                    ' Because this check comes last, it overrides even Konfiguration-Alle and cuts
                    ' the array down to one slot holding the active configuration's name.
                    If EigKonfig = "AktKonf" Then
                        Dim swConf As Configuration
                        swConf = IswModel.GetActiveConfiguration
                        ReDim Preserve ArrConfigShReturn(0)
                        ArrConfigShReturn(0) = swConf.Name
                    End If

                Case 3
                    ' For drawings, ArrConfigShReturn keeps its single initial slot holding
                    ' Nothing, which joins below as an empty configuration name.
                    ReDim Preserve ArrConfigNameRe(0)
                    ArrConfigNameRe(0) = ""
                Case Else
                    ' Any other document type stops before anything is written.
                    MessageBox.Show("Dokument Typ unbekant !!!")
                    If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
                    Exit Sub
            End Select

            ' When EigName is "0~0", only an error line is logged and EigAdd3 is never called.
            If EigName = "0~0" Then
                lstNestSw.Items.Add(":::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::Eigenschaftenname darf nicht '0~0' sein  " &
                                        "::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::::")
                lstNestSw.Items.Add("")
                lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
            Else
                Dim ewN As String
                Dim i As Integer
                ' If no option added a name, the single Nothing slot still makes this loop run
                ' once with an empty configuration name.
                For i = 0 To ArrConfigShReturn.GetUpperBound(0)
                    ewN = ""
                    If Not EigText1 = "0~0" Then ewN = EigText1
                    If Not EigWert1 = "0~0" Then ewN = ewN & """" & EigWert1 & "@" & ArrConfigShReturn(i) & "@" & ActDocNameExt & """"
                    If Not EigText2 = "0~0" Then ewN = ewN & EigText2
                    If Not EigWert2 = "0~0" Then ewN = ewN & """" & EigWert2 & "@" & ArrConfigShReturn(i) & "@" & ActDocNameExt & """"
                    If Not EigText3 = "0~0" Then ewN = ewN & EigText3
                    If Not EigWert3 = "0~0" Then ewN = ewN & """" & EigWert3 & "@" & ArrConfigShReturn(i) & "@" & ActDocNameExt & """"
                    If Not EigText4 = "0~0" Then ewN = ewN & EigText4
                    If Not EigWert4 = "0~0" Then ewN = ewN & """" & EigWert4 & "@" & ArrConfigShReturn(i) & "@" & ActDocNameExt & """"
                    lstNestSw.Items.Add("Konfiguration zu aktualisieren: " & ArrConfigShReturn(i))
                    ' CInt throws if DataTyp is empty or not numeric, and that ends the loop in
                    ' the handler. Configurations that were already passed to EigAdd3 stay as
                    ' written.
                    lstNestSw.Items.Add("NeueWert: " & EigAdd3(EigName, CInt(EigDataTyp), ewN, 0, ArrConfigShReturn(i)))
                    lstNestSw.Items.Add("")
                    lstNestSw.SelectedIndex = lstNestSw.Items.Count - 1
                Next
            End If

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
        Catch ex As Exception
            ' This handler is also reached when ArrEnumWert is shorter than ArrEnumName.
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("BlattAnsichtStueckliste: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub

End Class
End Namespace
