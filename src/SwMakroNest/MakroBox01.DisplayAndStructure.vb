' Applies stored view-preference toggles to the open SolidWorks model and rebuilds it, and for
' drawings lists every visible view. The three parallel arrays describe one setting per index i: a
' name, a value as text, and a toggle id. Results and errors go to lstNestSw, except the outer
' error in SetDisplay, which opens a message box.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst
Imports System.Data.OleDb

Namespace SwMakroNest
Partial Public Class MakroBox01
    Inherits System.Windows.Forms.Form

    'Solidworks Deklarationen

    Private Sub DisplayAllTypes(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        Dim mark As Long
        Dim i As Integer
        Dim anwert As Boolean

        ' eA stays empty when no entry is named "Einblenden Alles", so anwert keeps its default
        ' False.
        Dim eA = ""
        Try
            'Für das ganze Modell
            For i = 0 To ArrEnumName.GetUpperBound(0)

                If ArrEnumName(i) = ("Einblenden Alles") Then

                    eA = ArrEnumWert(i)
                End If
            Next
            ' A stored "False" switches the toggle on; any other value, or none, leaves it False.
            If eA = "False" Then anwert = True


            mark = 198
            'ganzes Modell anzeigen
            IswModel.SetUserPreferenceToggle(mark, anwert)

            ' The rebuild is what makes the changed toggle take effect.
            IswModel.EditRebuild3()

        Catch ex As Exception
            lstNestSw.Items.Add("DisplayAllTypes: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try

    End Sub

    Private Sub SetDisplay(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        Dim mark As Long
        Dim i As Integer
        Dim anwert As Boolean
        Dim resultH As Boolean

        Try

            ' The whole-model toggle is set first, while anwert still holds its default False.
            mark = 198
            'ganzes Modell anzeigen
            IswModel.SetUserPreferenceToggle(mark, anwert)
            'Für das ganze Modell
            For i = 0 To ArrEnumName.GetUpperBound(0)
                ' If ArrEnumWert(i) is neither "True" nor "False", anwert keeps the previous
                ' entry's value.
                mark = ArrEnumbol(i)

                'Sichere His Werte auf anwert
                If ArrEnumWert(i) = ("True") Then anwert = True
                If ArrEnumWert(i) = ("False") Then anwert = False

                Try
                    ' Entries holding "0~0" are skipped, and an exception from one toggle is
                    ' swallowed so the loop can continue.
                    If ArrEnumWert(i) <> ("0~0") Then
                        'setze wieder Ansichts Preferences 
                        resultH = IswModel.SetUserPreferenceToggle(mark, anwert)
                    End If
                Catch ex As Exception

                End Try

                ' resultH is not reset between entries.
                If resultH = False Then lstNestSw.Items.Add("SetDisplay: " & ArrEnumWert(i) & "  " & anwert & "  " & mark & "    ----------------------- ")

            Next
            IswModel.EditRebuild3()

        Catch ex As Exception
            MessageBox.Show("SetDisplay:  " & ex.Message)
        End Try

    End Sub

    Private Sub BlattAnsichtStueckliste(ArrEnumName As Array, ArrEnumWert As Array, ArrEnumbol As Array)
        ' Only drawings have sheets and drawing views.
        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then
            lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!")
            Exit Sub
        End If

        Dim swView As IView
        Dim swModel As IModelDoc2
        Dim i As Integer
        Dim SelMgr As ISelectionMgr

        Dim Bereich As String

        Dim swSheet As ISheet

        Dim Nr As Integer
        Dim Datei As String
        Dim Titel As String

        IswDrawing = IswModel
        Dim AnzahlAbgelehnt As Integer

        For i = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = ("Bereich") Then Bereich = ArrEnumWert(i)
        Next

        SelMgr = IswModel.SelectionManager

        'Aktivieren der Ansichten
        Dim section As String
        ' The count starts at -1, so the first visible view moves it to index 0, which already
        ' exists in StueckListe.
        AnzahlAbgelehnt = -1
        Dim StueckListe(0) As String

        Try
            IswDrawing = IswModel

            ' Form der Auflistung
            Dim strformat As String = "    {0,40}"

            ' ArrViews(i) and strBlatt(i) belong together, because a view can only be activated by
            ' name once its sheet is active.
            For i = 0 To ArrViews.GetUpperBound(0)

                IswDrawing.ActivateSheet(strBlatt(i))

                If IswDrawing.ActivateView(ArrViews(i).GetName2) Then
                    swView = IswDrawing.ActiveDrawingView

                    ' ReDim Preserve grows the array by one row and keeps the earlier rows.
                    If swView.GetVisible Then
                        AnzahlAbgelehnt = AnzahlAbgelehnt + 1
                        ReDim Preserve StueckListe(AnzahlAbgelehnt)

                        swSheet = swView.Sheet
                        swModel = swView.ReferencedDocument

                        ' "-x-" fills the columns of a view with no referenced model, so its row
                        ' still has six columns.
                        Datei = "-x-"
                        Titel = "-x-"
                        If Not IsNothing(swModel) Then
                            Dim swConfig As Configuration
                            swConfig = swModel.GetActiveConfiguration
                            Datei = swConfig.Name
                            Titel = swModel.GetTitle

                        End If

                        section = "  -  "

                        If swView.GetKeepLinkedToBOM Then section = swView.GetKeepLinkedToBOMName
                        ' Each column is 4 spaces plus a right-aligned 40-character field, so a
                        ' row is at least 6 × 44 = 264 characters.
                        StueckListe(AnzahlAbgelehnt) = String.Format(strformat,
                     swSheet.GetName) & String.Format(strformat,
                     swView.GetName2()) & String.Format(strformat,
                           section) & String.Format(strformat,
                          Titel) & String.Format(strformat, Datei) & String.Format(strformat, swView.DisplayState)

                    End If

                End If

            Next

            lstNestSw.Items.Add(" ")
            ' If no view was visible, the single empty initial element is still printed.
            For Nr = 0 To StueckListe.GetUpperBound(0)
                lstNestSw.Items.Add(StueckListe(Nr))
            Next
            lstNestSw.Items.Add(" ")

        Catch ex As Exception
            ' When an error occurs inside the loop, none of the collected rows are printed.
            lstNestSw.Items.Add("BlattAnsichtStueckliste: ::::::::::::::::::::::::::::::  " & ex.Message)
        End Try


    End Sub

End Class
End Namespace
