' Two form routines that take parallel arrays of names, values and numeric ids. SetDisplay applies
' boolean document preference toggles to the active SolidWorks model and then rebuilds it.
' BlattAnsichtStueckliste works only on drawings: it walks ArrViews together with the sheet names
' in strBlatt and writes one formatted row per visible view into lstNestSw. Failures are mostly
' written to lstNestSw rather than raised.
Imports SolidWorks.Interop.sldworks
Imports SolidWorks.Interop.swconst

Imports System
Imports System.Data.SqlClient
Imports System.IO.File

Namespace NestSw
Partial Public Class FormNest01
    Inherits Form


#Region "Allgemeine Funktionen"

    Private Sub SetDisplay(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)
        Dim bRet As Boolean
        Try
            Dim enumB As Long
            ' Before the loop, toggle 198 is set once with bval still at its default of False.
            enumB = 198
            Dim bval As Boolean
            IswModel.SetUserPreferenceToggle(enumB, bval)

            For i = 0 To ArrEnumName.GetUpperBound(0)

                ' ArrEnumbol and ArrEnumWert must be at least as long as ArrEnumName; otherwise
                ' the outer Catch ends the whole run.
                enumB = ArrEnumbol(i)
                ' A value other than "True" or "False" keeps bval from the previous entry.
                If ArrEnumWert(i) = "True" Then bval = True
                If ArrEnumWert(i) = "False" Then bval = False

                Try
                    ' For "0~0", or when the call throws, bRet keeps its earlier result, so the
                    ' log line below reflects that earlier outcome.
                    If ArrEnumWert(i) <> "0~0" Then bRet = IswModel.SetUserPreferenceToggle(enumB, bval)
                Catch ex As Exception

                End Try
                If bRet = False Then lstNestSw.Items.Add("SetDisplay: " & ArrEnumWert(i) & "  " & bval.ToString & "  " & enumB.ToString & "    ----------------------- ")
            Next

            ' The rebuild runs once, after all toggles have been applied.
            IswModel.EditRebuild3()
        Catch ex As Exception
            MessageBox.Show("SetDisplay:  " & ex.Message)
        End Try
    End Sub

    Private Sub BlattAnsichtStueckliste(ByVal ArrEnumName As Array, ByVal ArrEnumWert As Array, ByVal ArrEnumbol As Array)

        If ActDocTyp <> swDocumentTypes_e.swDocDRAWING Then lstNestSw.Items.Add("Nur für SLDDRW !!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!!") : Exit Sub

        IswDrawing = IswModel

        Dim Bereich As String
        For i = 0 To ArrEnumName.GetUpperBound(0)
            If ArrEnumName(i) = "Bereich" Then Bereich = ArrEnumWert(i)
        Next

        Dim selMgr As ISelectionMgr = IswModel.SelectionManager
        Dim iarrIndex As Integer = -1
        ' This starts with one empty slot that the first visible view overwrites at index 0, so
        ' with no visible views a single blank row is printed.
        Dim arrSt() As String = {""}
        Try
            ' CommandInProgress is cleared again both after the listing and in the Catch.
            If swApp.CommandInProgress = False Then swApp.CommandInProgress = True
            IswDrawing = IswModel
            Dim f As String = "    {0,40}"

            ' ArrViews(k) and strBlatt(k) are paired, so the sheet is activated before its view.
            For k = 0 To ArrViews.GetUpperBound(0)

                IswDrawing.ActivateSheet(strBlatt(k))

                If IswDrawing.ActivateView(ArrViews(k).GetName2) Then

                    Dim sWV As IView = IswDrawing.ActiveDrawingView

                    If sWV.GetVisible = True Then


                        iarrIndex += 1
                        ReDim Preserve arrSt(iarrIndex)
                        Dim Blatt As ISheet = sWV.Sheet

                        Dim modelb As IModelDoc2
                        modelb = sWV.ReferencedDocument
                        ' The "-x-" placeholder fills both the title and the configuration columns
                        ' when the view has no referenced document.
                        Dim Konfig As String = Chr(45) & "x" & Chr(45)
                        If IsNothing(modelb) = False Then
                            Dim modelkonfig As Configuration = modelb.GetActiveConfiguration
                            Konfig = modelkonfig.Name
                        End If

                        Dim nameBOMBemerkung As String = "  -  "
                        If sWV.GetKeepLinkedToBOM = True Then
                            Dim nameBOM As String = sWV.GetKeepLinkedToBOMName

                            nameBOMBemerkung = nameBOM

                        End If

                        ' Each column is four spaces plus a right-aligned 40-character field, so a
                        ' 5-character sheet name is preceded by 39 spaces.
                        arrSt(iarrIndex) = String.Format(f, Blatt.GetName) & String.Format(f, sWV.GetName2) &
                                       String.Format(f, nameBOMBemerkung) & String.Format(f, If(IsNothing(modelb), Konfig, modelb.GetTitle)) & String.Format(f, Konfig) & String.Format(f, sWV.DisplayState)

                    End If
                End If

            Next
            lstNestSw.Items.Add(" ")
            For k = 0 To arrSt.GetUpperBound(0)
                lstNestSw.Items.Add(arrSt(k))
            Next
            lstNestSw.Items.Add(" ")

            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
        Catch ex As Exception
            If swApp.CommandInProgress = True Then swApp.CommandInProgress = False
            lstNestSw.Items.Add("BlattAnsichtStueckliste: ::::::::::::::::::::::::::::::  " & ex.Message)

        End Try
    End Sub


#End Region



End Class
End Namespace
