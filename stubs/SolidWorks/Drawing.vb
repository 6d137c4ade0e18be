' Stand-in for the CAD program's API (not the real one): drawings, their sheets and views, the
' dimensions and annotations in a view, and bills of materials. Kept in memory; only the members
' the program calls, plus public constructors and collections to build input drawings.
Imports System.Collections

Namespace SolidWorks.Interop.sldworks

    Public Class IDrawingDoc
        Inherits ModelDoc2
        Public ReadOnly Sheets As New List(Of ISheet)
        Public CurrentSheet As ISheet
        ''' <summary>The activated view; Nothing while the sheet itself is active.</summary>
        Public ActiveView As IView
        Public EditingTemplate As Boolean

        Public Sub New(PathName As String)
            MyBase.New(PathName, 3)
        End Sub

        Public Function GetSheetNames() As Object
            Return Sheets.Select(Function(s) s.Name).ToArray
        End Function

        Public ReadOnly Property Sheet(Name As String) As ISheet
            Get
                Return Sheets.FirstOrDefault(Function(s) s.Name = Name)
            End Get
        End Property

        Public Function GetCurrentSheet() As Object
            Return CurrentSheet
        End Function

        Public ReadOnly Property ActiveDrawingView As IView
            Get
                Return ActiveView
            End Get
        End Property

        Public Function ActivateView(Name As String) As Boolean
            Dim view = CurrentSheet?.Views.FirstOrDefault(Function(v) v.Name = Name)
            If view Is Nothing Then Return False
            ActiveView = view
            Return True
        End Function

        Public Sub EditTemplate()
            EditingTemplate = True
        End Sub

        Public Sub EditSheet()
            EditingTemplate = False
        End Sub

        Public Sub EditRebuild()
            EditRebuild3()
        End Sub

        Public Sub ViewZoomtofit2()
            Extension.ViewZoomtoSheet()
        End Sub
    End Class

    ''' <summary>A sheet: its format (paper code, template, scale, size in metres), views and table anchors.</summary>
    Public Class ISheet
        Public Name As String
        Public ReadOnly Drawing As IDrawingDoc
        Public ReadOnly Views As New List(Of IView)
        Public ReadOnly Tables As New List(Of BomTableAnnotation)
        Public PaperSize As Integer = 12
        Public TemplateSize As Integer = 12
        Public Scale1 As Double = 1
        Public Scale2 As Double = 1
        Public FirstAngle As Boolean = True
        Public Width As Double = 0.42
        Public Height As Double = 0.297
        Public TemplateName As String = ""
        Public CustomPropertyView As String = ""
        Public TemplateReloads As Integer
        Private ReadOnly Anchors As New Dictionary(Of Integer, TableAnchor)
        Private Shared ReadOnly PaperSizes As New Dictionary(Of Integer, Double()) From {{6, {0.297, 0.21}}, {7, {0.21, 0.297}}, {8, {0.42, 0.297}},
            {9, {0.594, 0.42}}, {10, {0.841, 0.594}}, {11, {1.189, 0.841}}}

        Public Sub New(Drawing As IDrawingDoc, Name As String)
            Me.Drawing = Drawing
            Me.Name = Name
            Drawing.Sheets.Add(Me)
            If Drawing.CurrentSheet Is Nothing Then Drawing.CurrentSheet = Me
        End Sub

        Public Function GetName() As String
            Return Name
        End Function

        ''' <summary>Nothing for a sheet without views.</summary>
        Public Function GetViews() As Object
            If Views.Count = 0 Then Return Nothing
            Return Views.Cast(Of Object).ToArray
        End Function

        ''' <summary>Paper code, template code, scale, first angle, width, height, same custom properties.</summary>
        Public Function GetProperties2() As Object
            Return New Double() {PaperSize, TemplateSize, Scale1, Scale2, If(FirstAngle, 1, 0), Width, Height, 1}
        End Function

        Public Sub SetProperties2(PaperSz As Integer, Templ As Integer, Scale1 As Double, Scale2 As Double, FirstAngle As Boolean, Width As Double, Height As Double, SameCustomProp As Boolean)
            SetSize(PaperSz, Width, Height)
            TemplateSize = Templ
            Me.Scale1 = Scale1
            Me.Scale2 = Scale2
            Me.FirstAngle = FirstAngle
        End Sub

        Public Function GetTemplateName() As String
            Return TemplateName
        End Function

        Public Function GetSheetFormatName() As String
            Return TemplateName.Substring(TemplateName.LastIndexOf("\"c) + 1)
        End Function

        ''' <summary>A paper code of a standard size (6 to 11) brings its own width and height;
        ''' the given ones count for a user-defined size.</summary>
        Public Function SetSize(PaperSz As Integer, Width As Double, Height As Double) As Boolean
            PaperSize = PaperSz
            ' Paper codes 0 to 5 are missing from this table, so here they take the given width
            ' and height as a user-defined size would, unlike SolidWorks, which gives those codes
            ' standard sizes of their own.
            Me.Width = If(PaperSizes.ContainsKey(PaperSz), PaperSizes(PaperSz)(0), Width)
            Me.Height = If(PaperSizes.ContainsKey(PaperSz), PaperSizes(PaperSz)(1), Height)
            Return True
        End Function

        ''' <summary>0 when the sheet has a template to reload, 1 when it has none.</summary>
        Public Function ReloadTemplate(KeepModifications As Boolean) As Integer
            ' This stub only counts the call: nothing of the format is read again and
            ' KeepModifications is ignored, unlike SolidWorks, which reloads the sheet format from
            ' its file.
            If TemplateName = "" Then Return 1
            TemplateReloads += 1
            Return 0
        End Function

        Public Function GetSize(ByRef Width As Double, ByRef Height As Double) As Integer
            Width = Me.Width
            Height = Me.Height
            Return PaperSize
        End Function

        Public ReadOnly Property TableAnchor(Type As Integer) As TableAnchor
            Get
                If Not Anchors.ContainsKey(Type) Then Anchors(Type) = New TableAnchor
                Return Anchors(Type)
            End Get
        End Property
    End Class

    Public Class TableAnchor
        Private Place As Double() = {0, 0}

        Public Property Position As Object
            Get
                Return Place.Clone
            End Get
            Set(value As Object)
                Place = CType(value, Double()).Clone
            End Set
        End Property
    End Class

    ''' <summary>A drawing view: its model and configuration, scale and position, dimensions,
    ''' centre marks and lines, and the BOM it is linked to.</summary>
    Public Class IView
        Public Name As String
        Public ReadOnly Sheet As ISheet
        Public Visible As Boolean = True
        Public ReadOnly DisplayDimensions As New List(Of IDisplayDimension)
        Public ReadOnly CenterMarks As New List(Of ICenterMark)
        Public ReadOnly CenterLines As New List(Of ICenterLine)
        Public TangentEdges As Integer
        Private Ratio As Double() = {1, 1}
        Private Place As Double() = {0.1, 0.1}
        Public UseSheetScale As Integer
        Public UseParentScale As Boolean
        Public UniqueName As String
        Public ReferencedDocument As IModelDoc2
        Public ReferencedConfiguration As String = ""
        Public DisplayState As String = ""
        Public Type As Integer = 7
        Public DisplayMode As Integer
        Public KeepLinkedToBOM As Boolean
        Public KeepLinkedToBOMName As String = ""

        Public Sub New(Sheet As ISheet, Name As String)
            Me.Sheet = Sheet
            Me.Name = Name
            UniqueName = Name
            Sheet.Views.Add(Me)
        End Sub

        Public Function GetName2() As String
            Return Name
        End Function

        ''' <summary>Numerator and denominator; given and taken as copies, as arrays cross the API.</summary>
        Public Property ScaleRatio As Object
            Get
                Return Ratio.Clone
            End Get
            Set(value As Object)
                Ratio = CType(value, Double()).Clone
            End Set
        End Property

        ''' <summary>x and y on the sheet in metres, as copies.</summary>
        Public Property Position As Object
            Get
                Return Place.Clone
            End Get
            Set(value As Object)
                Place = CType(value, Double()).Clone
            End Set
        End Property

        Public Function GetUniqueName() As String
            Return UniqueName
        End Function

        Public Function GetVisible() As Boolean
            Return Visible
        End Function

        Public ReadOnly Property ScaleDecimal As Double
            Get
                Return Ratio(0) / Ratio(1)
            End Get
        End Property

        Public Function GetDisplayMode2() As Integer
            Return DisplayMode
        End Function

        ''' <summary>Nothing when the view has none, as the callers test.</summary>
        Public Function GetDisplayDimensions() As Object
            If DisplayDimensions.Count = 0 Then Return Nothing
            Return DisplayDimensions.Cast(Of Object).ToArray
        End Function

        Public Function GetFirstCenterMark() As Object
            Return CenterMarks.FirstOrDefault
        End Function

        Public Function GetFirstCenterLine() As Object
            Return CenterLines.FirstOrDefault
        End Function

        Public Sub SetDisplayTangentEdges2(Mode As Integer)
            TangentEdges = Mode
        End Sub

        Public Function GetReferencedModelName() As String
            Return If(ReferencedDocument?.GetPathName, "")
        End Function

        Public Function GetKeepLinkedToBOM() As Boolean
            Return KeepLinkedToBOM
        End Function

        Public Function GetKeepLinkedToBOMName() As String
            Return KeepLinkedToBOMName
        End Function

        Public Function SetKeepLinkedToBOM(Keep As Boolean, BomName As String) As Boolean
            If Keep AndAlso Not Sheet.Drawing.Features.Any(Function(f) f.Name = BomName) Then Return False
            KeepLinkedToBOM = Keep
            KeepLinkedToBOMName = If(Keep, BomName, "")
            Return True
        End Function

        ''' <summary>Adds a BOM table of this view's model to the sheet, with its feature "BomFeat".</summary>
        Public Function InsertBomTable4(UseAnchorPoint As Boolean, X As Double, Y As Double, AnchorType As Integer, BomType As Integer, Configuration As String, TableTemplate As String, Hidden As Boolean, IndentedNumberingType As Integer, DetailedCutList As Boolean) As Object
            If ReferencedDocument Is Nothing Then Return Nothing
            Dim drw = Sheet.Drawing
            Dim n = 1
            ' New BOM features always get the German name Stückliste plus the first free number
            ' here, unlike SolidWorks, whose default feature name follows its interface language.
            Do While drw.Features.Any(Function(f) f.Name = "Stückliste" & n)
                n += 1
            Loop
            ' The table template is only stored as a path and never opened, unlike SolidWorks,
            ' which builds the table's columns from that file.
            Dim table As New BomTableAnnotation With {.Sheet = Sheet, .Anchored = UseAnchorPoint, .AnchorType = AnchorType,
                .Position = New Double() {X, Y}, .BomType = BomType, .Configuration = Configuration, .Template = TableTemplate,
                .Hidden = Hidden, .Numbering = IndentedNumberingType, .DetailedCutList = DetailedCutList}
            table.BomFeature = New IBomFeature With {.Name = "Stückliste" & n, .Table = table}
            Dim feat As New IFeature(drw, table.BomFeature.Name, "BomFeat") With {.SpecificFeature = table.BomFeature}
            Sheet.Tables.Add(table)
            Return table
        End Function
    End Class

    Public Class IDisplayDimension
        Public Name As String
        Public ReadOnly View As IView
        Public Type2 As Integer
        Public ArrowSide As Integer
        Public CenterText As Boolean
        Public ReadOnly Precision As Integer() = {0, 0, 0, 0}
        Public ArrowHeadUseDoc As Boolean
        Public ArrowHead1 As Integer
        Public ArrowHead2 As Integer
        Public ReadOnly Texts As String() = {"", "", "", ""}
        Public LowerText As String = ""
        Public ReadOnly Dimension As New IDimension

        Public Sub New(View As IView, Name As String, Value As Double, Type2 As Integer)
            Me.View = View
            Me.Name = Name
            Me.Type2 = Type2
            Dimension.Value = Value
            View.DisplayDimensions.Add(Me)
        End Sub

        Public Function GetNameForSelection() As String
            Return Name & "@" & View.Name
        End Function

        Public Function SetPrecision3(Primary As Integer, Dual As Integer, PrimaryTol As Integer, DualTol As Integer) As Boolean
            Precision(0) = Primary : Precision(1) = Dual : Precision(2) = PrimaryTol : Precision(3) = DualTol
            Return True
        End Function

        Public Function SetArrowHeadStyle2(UseDoc As Boolean, Arrow1 As Integer, Arrow2 As Integer) As Boolean
            ArrowHeadUseDoc = UseDoc : ArrowHead1 = Arrow1 : ArrowHead2 = Arrow2
            Return True
        End Function

        Public Sub SetText(WhichText As Integer, Text As String)
            Texts(WhichText) = Text
        End Sub

        Public Sub SetLowerText(Text As String)
            LowerText = Text
        End Sub

        Public Function GetDimension2(Index As Integer) As Object
            Return Dimension
        End Function
    End Class

    Public Class DisplayDimension
        Inherits IDisplayDimension
        Public Sub New(View As IView, Name As String, Value As Double, Type2 As Integer)
            MyBase.New(View, Name, Value, Type2)
        End Sub
    End Class

    ''' <summary>A dimension's value in metres and its tolerance.</summary>
    Public Class IDimension
        Public Value As Double
        Public ReadOnly Tolerance As New IDimensionTolerance
    End Class

    Public Class IDimensionTolerance
        Public Type As Integer
        Public MinValue As Double
        Public MaxValue As Double
        Public HoleFit As String
        Public ShaftFit As String
        Public FitDisplayStyle As Integer
        Public ShowParenthesis As Boolean

        Public Function SetValues(MinValue As Double, MaxValue As Double) As Boolean
            Me.MinValue = MinValue
            Me.MaxValue = MaxValue
            Return True
        End Function

        Public Function SetFitValues(HoleFit As String, ShaftFit As String) As Boolean
            Me.HoleFit = HoleFit
            Me.ShaftFit = ShaftFit
            Return True
        End Function
    End Class

    ''' <summary>The annotation of a centre mark or line: selecting it selects that item in the drawing.</summary>
    Public Class IAnnotation
        Implements IDeletable
        Private ReadOnly Owner As CentreItem

        Friend Sub New(Owner As CentreItem)
            Me.Owner = Owner
        End Sub

        Public Function Select3(Append As Boolean, Data As SelectData) As Boolean
            Owner.View.Sheet.Drawing.SelectionManager.Add(0, Me, Append, If(Data?.Mark, 0))
            Return True
        End Function

        Private Sub Delete() Implements IDeletable.Delete
            Owner.Siblings.Remove(Owner)
        End Sub
    End Class

    ''' <summary>A centre mark or line in its view's list, detached or not.</summary>
    Public MustInherit Class CentreItem
        Public Detached As Boolean
        Friend ReadOnly View As IView
        Friend ReadOnly Siblings As IList

        Friend Sub New(View As IView, Detached As Boolean, Siblings As IList)
            Me.View = View
            Me.Detached = Detached
            Me.Siblings = Siblings
            Siblings.Add(Me)
        End Sub

        Public Function GetAnnotation() As Object
            Return New IAnnotation(Me)
        End Function

        Public Function IsDetached(Index As Integer) As Boolean
            Return Detached
        End Function

        Public Function GetNext() As Object
            Dim index = Siblings.IndexOf(Me) + 1
            Return If(index < Siblings.Count, Siblings(index), Nothing)
        End Function
    End Class

    Public Class ICenterMark
        Inherits CentreItem
        Public Sub New(View As IView, Detached As Boolean)
            MyBase.New(View, Detached, View.CenterMarks)
        End Sub
    End Class

    Public Class ICenterLine
        Inherits CentreItem
        Public Sub New(View As IView, Detached As Boolean)
            MyBase.New(View, Detached, View.CenterLines)
        End Sub
    End Class

    Public Class IBomFeature
        Public Name As String
        Public FollowAssemblyOrder2 As Boolean
        Public DisplayAsOneItem As Boolean
        Public Table As BomTableAnnotation
    End Class

    ''' <summary>A BOM table on a sheet.</summary>
    Public Class IBomTableAnnotation
        Implements IDeletable
        Public Sheet As ISheet
        Public BomFeature As IBomFeature
        Public Anchored As Boolean
        Public AnchorType As Integer
        Public Position As Double()
        Public BomType As Integer
        Public Configuration As String
        Public Template As String
        Public Hidden As Boolean
        Public Numbering As Integer
        Public DetailedCutList As Boolean

        Friend Sub Delete() Implements IDeletable.Delete
            Sheet.Tables.Remove(Me)
        End Sub
    End Class

    Public Class BomTableAnnotation
        Inherits IBomTableAnnotation
    End Class

End Namespace
