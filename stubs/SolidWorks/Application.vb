' Stand-in for the CAD program's API (not the real one): the running application, its documents
' and what they hold in memory. Only the members the program calls, plus public constructors and
' collections to build input documents. The I-names are plain classes here; the other names of
' the same thing derive from them.
Imports System.Runtime.InteropServices

Namespace SolidWorks.Interop.sldworks

    ''' <summary>One running application: every instance shares the open documents and the active one.</summary>
    Public Class ISldWorks
        Public Shared ReadOnly Documents As New List(Of IModelDoc2)
        Private Shared ActiveDocument As IModelDoc2
        Private Shared Busy As Boolean
        Private Shared Shown As Boolean

        ''' <summary>
        ''' Settable only in this stub, which also adds the document to Documents; in SolidWorks
        ''' ActiveDoc is read-only, and a document becomes active by being opened or activated.
        ''' </summary>
        Public Property ActiveDoc As Object
            Get
                Return ActiveDocument
            End Get
            Set(value As Object)
                ActiveDocument = value
                If value IsNot Nothing AndAlso Not Documents.Contains(value) Then Documents.Add(value)
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return Shown
            End Get
            Set(value As Boolean)
                Shown = value
            End Set
        End Property

        Public Property CommandInProgress As Boolean
            Get
                Return Busy
            End Get
            Set(value As Boolean)
                Busy = value
            End Set
        End Property

        Private Shared Function Find(Name As String) As IModelDoc2
            Return Documents.FirstOrDefault(Function(d) String.Equals(d.GetPathName, Name, StringComparison.OrdinalIgnoreCase) OrElse String.Equals(d.GetTitle, Name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>
        ''' Opens nothing from disk. Only a document already in Documents, matched by path or title,
        ''' is found and made active, and Options and Configuration are ignored. SolidWorks, by
        ''' contrast, loads the file.
        ''' </summary>
        Public Function OpenDoc6(FileName As String, Type As Integer, Options As Integer, Configuration As String, ByRef Errors As Integer, ByRef Warnings As Integer) As Object
            Dim doc = Find(FileName)
            If doc Is Nothing OrElse doc.GetType <> Type Then Errors = 2 : Return Nothing
            ActiveDocument = doc
            Return doc
        End Function

        Public Function ActivateDoc(Name As String) As Object
            Dim doc = Find(Name)
            If doc IsNot Nothing Then ActiveDocument = doc
            Return doc
        End Function

        Public Function ActivateDoc2(Name As String, Silent As Boolean, ByRef Errors As Integer) As Object
            Dim doc = Find(Name)
            If doc Is Nothing Then Errors = 1 Else ActiveDocument = doc
            Return doc
        End Function
    End Class

    <ComVisible(True), ProgId("SldWorks.Application")>
    Public Class SldWorks
        Inherits ISldWorks
    End Class

    ''' <summary>A document: part (1), assembly (2) or drawing (3).</summary>
    Public Class IModelDoc2
        Public PathName As String
        Public ReadOnly DocType As Integer
        Public ReadOnly Features As New List(Of IFeature)
        Public ReadOnly Configurations As New List(Of Configuration)
        Public ActiveConfigurationName As String = ""
        Public ReadOnly Toggles As New Dictionary(Of Integer, Boolean)
        Public ReadOnly IntegerPreferences As New Dictionary(Of Integer, Integer)
        Public ReadOnly DoublePreferences As New Dictionary(Of Integer, Double)
        Public ReadOnly DocumentProperties As New ICustomPropertyManager
        Public OpenedReadOnly As Boolean
        Public RebuildCount As Integer
        Public RedrawCount As Integer
        Public SaveCount As Integer
        Public ReadOnly Property SelectionManager As SelectionMgr
        Public ReadOnly Property Extension As IModelDocExtension
        Public ReadOnly Property ConfigurationManager As New ConfigurationManager

        Public Sub New(PathName As String, DocType As Integer)
            Me.PathName = PathName
            Me.DocType = DocType
            SelectionManager = New SelectionMgr
            Extension = New IModelDocExtension(Me)
        End Sub

        Public Function GetPathName() As String
            Return PathName
        End Function

        Public Function GetTitle() As String
            Return PathName.Substring(PathName.LastIndexOf("\"c) + 1)
        End Function

        Public Shadows Function [GetType]() As Integer
            Return DocType
        End Function

        Public Function IsOpenedReadOnly() As Boolean
            Return OpenedReadOnly
        End Function

        Public Function FirstFeature() As Object
            Return Features.FirstOrDefault
        End Function

        Public Function GetConfigurationNames() As Object
            Return Configurations.Select(Function(c) c.Name).ToArray
        End Function

        Public Function GetConfigurationByName(Name As String) As Object
            Return Configurations.FirstOrDefault(Function(c) c.Name = Name)
        End Function

        Public Function GetActiveConfiguration() As Object
            Return ActiveConfiguration()
        End Function

        Friend Function ActiveConfiguration() As Configuration
            Return Configurations.FirstOrDefault(Function(c) c.Name = ActiveConfigurationName)
        End Function

        Public Function ShowConfiguration2(Name As String) As Boolean
            If GetConfigurationByName(Name) Is Nothing Then Return False
            ActiveConfigurationName = Name
            Return True
        End Function

        ''' <summary>
        ''' This stub only counts the call and always returns True, where SolidWorks rebuilds the
        ''' model.
        ''' </summary>
        Public Function EditRebuild3() As Boolean
            RebuildCount += 1
            Return True
        End Function

        ''' <summary>
        ''' Only counts the call, where SolidWorks redraws the graphics window.
        ''' </summary>
        Public Sub GraphicsRedraw2()
            RedrawCount += 1
        End Sub

        Public Sub ClearSelection2(All As Boolean)
            SelectionManager.Items.Clear()
        End Sub

        ''' <summary>Deletes what is selected (but a feature that is not deletable) and clears the selection.</summary>
        Public Function EditDelete() As Boolean
            Dim deleted = False
            For Each item In SelectionManager.Items
                If TypeOf item.Item Is IFeature AndAlso Not CType(item.Item, IFeature).Deletable Then Continue For
                Dim part = TryCast(item.Item, IDeletable)
                If part IsNot Nothing Then part.Delete() : deleted = True
            Next
            SelectionManager.Items.Clear()
            Return deleted
        End Function

        Public Function SetUserPreferenceToggle(Preference As Integer, Value As Boolean) As Boolean
            Toggles(Preference) = Value
            Return True
        End Function

        Private Sub SetSelectedComponents(Hidden As Boolean)
            Dim state = ActiveConfiguration()?.ActiveDisplayState
            For Each item In SelectionManager.Items
                Dim comp = TryCast(item.Item, Component2)
                If comp Is Nothing Then Continue For
                If Hidden Then comp.HiddenIn.Add(state) Else comp.HiddenIn.Remove(state)
            Next
        End Sub

        Public Sub ShowComponent2()
            SetSelectedComponents(False)
        End Sub

        Public Sub HideComponent2()
            SetSelectedComponents(True)
        End Sub

        Public Function ActivateSheet(Name As String) As Boolean
            Dim drw = TryCast(Me, IDrawingDoc)
            Dim sh = drw?.Sheet(Name)
            If sh Is Nothing Then Return False
            drw.CurrentSheet = sh
            drw.ActiveView = Nothing
            Return True
        End Function

        ''' <summary>Sets up the current sheet; Name renames it.</summary>
        Public Function SetupSheet5(Name As String, PaperSize As Integer, TemplateIn As Integer, Scale1 As Double, Scale2 As Double, FirstAngle As Boolean, TemplateName As String, Width As Double, Height As Double, PropertyViewName As String, RemoveModifiedNotes As Boolean) As Boolean
            Dim sh = TryCast(Me, IDrawingDoc)?.CurrentSheet
            If sh Is Nothing Then Return False
            sh.Name = Name
            sh.SetProperties2(PaperSize, TemplateIn, Scale1, Scale2, FirstAngle, Width, Height, True)
            sh.TemplateName = TemplateName
            sh.CustomPropertyView = PropertyViewName
            Return True
        End Function

        ''' <summary>
        ''' Writes nothing to a file in this stub: it only counts the save, always returns True and
        ''' leaves Errors and Warnings untouched, where SolidWorks saves the document to disk.
        ''' </summary>
        Public Function Save3(Options As Integer, ByRef Errors As Integer, ByRef Warnings As Integer) As Boolean
            SaveCount += 1
            Return True
        End Function

        ''' <summary>
        ''' This stub only changes PathName and counts the save, where SolidWorks writes the
        ''' document to the new file.
        ''' </summary>
        Public Function SaveAs(NewName As String) As Boolean
            PathName = NewName
            SaveCount += 1
            Return True
        End Function

        ''' <summary>Renames the selected feature.</summary>
        Public Function SelectedFeatureProperties(Color As Integer, Transparency As Double, Diffuse As Double, Ambient As Double, Specular As Double, Shininess As Double, Emission As Double, UsePartProps As Boolean, Suppressed As Boolean, FeatName As String) As Boolean
            Dim feat = SelectionManager.Items.Select(Function(s) TryCast(s.Item, IFeature)).FirstOrDefault(Function(f) f IsNot Nothing)
            If feat Is Nothing Then Return False
            feat.Name = FeatName
            Return True
        End Function
    End Class

    Public Class ModelDoc2
        Inherits IModelDoc2
        Public Sub New(PathName As String, DocType As Integer)
            MyBase.New(PathName, DocType)
        End Sub
    End Class

    Public Class IAssemblyDoc
        Inherits ModelDoc2
        Public Sub New(PathName As String)
            MyBase.New(PathName, 2)
        End Sub
    End Class

    Public Class ConfigurationManager
    End Class

    Friend Interface IDeletable
        Sub Delete()
    End Interface

    Public Class IModelDocExtension
        Private ReadOnly Doc As IModelDoc2
        Public ToolboxPartType As Integer
        Public ZoomedToSheet As Integer

        Public Sub New(Doc As IModelDoc2)
            Me.Doc = Doc
        End Sub

        ''' <summary>"" or Nothing: the document's own properties; else the configuration's.</summary>
        Public ReadOnly Property CustomPropertyManager(ConfigName As String) As ICustomPropertyManager
            Get
                If String.IsNullOrEmpty(ConfigName) Then Return Doc.DocumentProperties
                Return Doc.GetConfigurationByName(ConfigName)?.Properties
            End Get
        End Property

        Public Function SetUserPreferenceInteger(Preference As Integer, Options As Integer, Value As Integer) As Boolean
            Doc.IntegerPreferences(Preference) = Value
            Return True
        End Function

        ''' <summary>
        ''' An unset preference gives 0 in this stub, where SolidWorks gives the preference's actual
        ''' value, including its default.
        ''' </summary>
        Public Function GetUserPreferenceDouble(Preference As Integer, Options As Integer) As Double
            Dim value As Double
            Doc.DoublePreferences.TryGetValue(Preference, value)
            Return value
        End Function

        ''' <summary>Selects a component of the active configuration, or a feature, by name.</summary>
        Public Function SelectByID2(Name As String, Type As String, X As Double, Y As Double, Z As Double, Append As Boolean, Mark As Integer, Callout As Object, Options As Integer) As Boolean
            Dim found As Object = Nothing
            If Type = "COMPONENT" Then
                Dim root = Doc.ActiveConfiguration()?.RootComponent
                If root IsNot Nothing Then found = root.AllChildren.FirstOrDefault(Function(c) c.GetSelectByIDString = Name)
            Else
                found = Doc.Features.FirstOrDefault(Function(f) f.Name = Name)
            End If
            If found Is Nothing Then Return False
            Doc.SelectionManager.Add(If(Type = "COMPONENT", 20, 0), found, Append, Mark)
            Return True
        End Function

        Public Function DeleteSelection2(Options As Integer) As Boolean
            Return Doc.EditDelete()
        End Function

        Public Sub ViewZoomtoSheet()
            ZoomedToSheet += 1
        End Sub
    End Class

    Public Class SelectData
        Public Mark As Integer
    End Class

    Public Class SelectionEntry
        Public Type As Integer
        Public Item As Object
        Public Mark As Integer
    End Class

    ''' <summary>The selection: 1-based, each entry with its selection type.</summary>
    Public Class ISelectionMgr
        Public ReadOnly Items As New List(Of SelectionEntry)

        Public Sub Add(Type As Integer, Item As Object, Optional Append As Boolean = True, Optional Mark As Integer = 0)
            If Not Append Then Items.Clear()
            If Not Items.Any(Function(s) s.Item Is Item) Then Items.Add(New SelectionEntry With {.Type = Type, .Item = Item, .Mark = Mark})
        End Sub

        Private Function Marked(Mark As Integer) As List(Of SelectionEntry)
            Return Items.Where(Function(s) Mark = -1 OrElse s.Mark = Mark).ToList
        End Function

        Public Function GetSelectedObjectCount2(Mark As Integer) As Integer
            Return Marked(Mark).Count
        End Function

        Public Function GetSelectedObjectType3(Index As Integer, Mark As Integer) As Integer
            Dim list = Marked(Mark)
            Return If(Index >= 1 AndAlso Index <= list.Count, list(Index - 1).Type, 0)
        End Function

        Public Function GetSelectedObject(Index As Integer) As Object
            Return If(Index >= 1 AndAlso Index <= Items.Count, Items(Index - 1).Item, Nothing)
        End Function

        ''' <summary>
        ''' Ignores Mark and gives a component only when the selected object is itself a Component2,
        ''' where SolidWorks gives the component that owns the selected entity, such as a face's
        ''' component.
        ''' </summary>
        Public Function GetSelectedObjectsComponent4(Index As Integer, Mark As Integer) As Object
            Return TryCast(GetSelectedObject(Index), Component2)
        End Function

        Public Function CreateSelectData() As Object
            Return New SelectData
        End Function
    End Class

    Public Class SelectionMgr
        Inherits ISelectionMgr
    End Class

    Public Class Configuration
        Public Name As String
        Public IsDerived As Boolean
        Public RootComponent As Component2
        Public ReadOnly Properties As New ICustomPropertyManager
        Public ReadOnly DisplayStates As New List(Of String)
        Public ActiveDisplayState As String

        Public Sub New(Doc As IModelDoc2, Name As String, Optional IsDerived As Boolean = False)
            Me.Name = Name
            Me.IsDerived = IsDerived
            Doc.Configurations.Add(Me)
            If Doc.ActiveConfigurationName = "" Then Doc.ActiveConfigurationName = Name
        End Sub

        Public Function GetRootComponent3(Resolve As Boolean) As Object
            Return RootComponent
        End Function

        Public Function GetDisplayStates() As Object
            Return DisplayStates.ToArray
        End Function

        Public Function GetDisplayStatesCount() As Integer
            Return DisplayStates.Count
        End Function

        Public Function CreateDisplayState(Name As String) As Boolean
            If DisplayStates.Contains(Name) Then Return False
            DisplayStates.Add(Name)
            Return True
        End Function

        Public Function DeleteDisplayState(Name As String) As Boolean
            If Not DisplayStates.Remove(Name) Then Return False
            If ActiveDisplayState = Name Then ActiveDisplayState = Nothing
            Return True
        End Function

        Public Function ApplyDisplayState(Name As String) As Boolean
            If Not DisplayStates.Contains(Name) Then Return False
            ActiveDisplayState = Name
            Return True
        End Function
    End Class

    ''' <summary>A component of an assembly: its model, children and visibility per display state.</summary>
    Public Class Component2
        Public Name2 As String
        Public ModelDoc As IModelDoc2
        Public ReadOnly Children As New List(Of Component2)
        Public Suppressed As Boolean
        Public IsPatternInstance As Boolean
        Public ReferencedConfiguration As String = ""
        Public ReferencedDisplayState2 As String
        Public ReadOnly HiddenIn As New HashSet(Of String)

        Public Sub New(Parent As Component2, Name2 As String, ModelDoc As IModelDoc2)
            Me.Name2 = Name2
            Me.ModelDoc = ModelDoc
            If Parent IsNot Nothing Then Parent.Children.Add(Me)
        End Sub

        Public Function GetChildren() As Object
            Return Children.Cast(Of Object).ToArray
        End Function

        Friend Function AllChildren() As IEnumerable(Of Component2)
            Return Children.SelectMany(Function(c) {c}.Concat(c.AllChildren))
        End Function

        Public Function IsSuppressed() As Boolean
            Return Suppressed
        End Function

        Public Function GetSelectByIDString() As String
            Return Name2
        End Function

        Public Function IGetModelDoc() As IModelDoc2
            Return ModelDoc
        End Function

        Public Function GetModelDoc2() As Object
            Return ModelDoc
        End Function
    End Class

    ''' <summary>Custom properties: name, type, value. A value is given back as it was stored.</summary>
    Public Class ICustomPropertyManager
        Public ReadOnly Values As New Dictionary(Of String, String)
        Public ReadOnly Types As New Dictionary(Of String, Integer)

        Public Function Add3(FieldName As String, FieldType As Integer, FieldValue As String, OverwriteExisting As Integer) As Integer
            If Values.ContainsKey(FieldName) AndAlso OverwriteExisting = 0 Then Return 1
            Values(FieldName) = FieldValue
            Types(FieldName) = FieldType
            Return 0
        End Function

        Public Function Delete2(FieldName As String) As Integer
            Types.Remove(FieldName)
            Return If(Values.Remove(FieldName), 0, 1)
        End Function

        ''' <summary>
        ''' UseCached is ignored, and the resolved value is always the stored text, since this stub
        ''' evaluates no linked or equation values, unlike SolidWorks, which resolves them.
        ''' </summary>
        Public Function Get4(FieldName As String, UseCached As Boolean, ByRef ValOut As String, ByRef ResolvedValOut As String) As Boolean
            Return Get2(FieldName, ValOut, ResolvedValOut)
        End Function

        Public Function Get2(FieldName As String, ByRef ValOut As String, ByRef ResolvedValOut As String) As Boolean
            Dim found = Values.TryGetValue(FieldName, ValOut)
            If Not found Then ValOut = ""
            ResolvedValOut = ValOut
            Return found
        End Function

        Public Function GetNames() As Object
            If Values.Count = 0 Then Return Nothing
            Return Values.Keys.Cast(Of Object).ToArray
        End Function

        Public Function GetType2(FieldName As String) As Integer
            Dim t As Integer
            Types.TryGetValue(FieldName, t)
            Return t
        End Function
    End Class

    ''' <summary>A feature of a document, or a sub-feature of another feature.</summary>
    Public Class IFeature
        Implements IDeletable
        Public Name As String
        Public ReadOnly TypeName As String
        Public ReadOnly SubFeatures As New List(Of IFeature)
        Public Definition As Object
        Public SpecificFeature As Object
        Public ExcludeFromCutList As Boolean
        Public Deletable As Boolean = True
        Private ReadOnly Owner As IModelDoc2
        Private ReadOnly Siblings As List(Of IFeature)

        Public Sub New(Owner As IModelDoc2, Name As String, TypeName As String)
            Me.New(Owner.Features, Name, TypeName)
            Me.Owner = Owner
        End Sub

        Public Sub New(Parent As IFeature, Name As String, TypeName As String)
            Me.New(Parent.SubFeatures, Name, TypeName)
            Owner = Parent.Owner
        End Sub

        Private Sub New(Siblings As List(Of IFeature), Name As String, TypeName As String)
            Me.Name = Name
            Me.TypeName = TypeName
            Me.Siblings = Siblings
            Siblings.Add(Me)
        End Sub

        Public Function GetTypeName2() As String
            Return TypeName
        End Function

        Public Function GetTypeName() As String
            Return TypeName
        End Function

        Public Function GetNextFeature() As Object
            Return Siblings.ElementAtOrDefault(Siblings.IndexOf(Me) + 1)
        End Function

        Public Function GetFirstSubFeature() As Object
            Return SubFeatures.FirstOrDefault
        End Function

        Public Function GetNextSubFeature() As Object
            Return GetNextFeature()
        End Function

        Public Function IGetDefinition() As Object
            Return Definition
        End Function

        Public Function GetSpecificFeature2() As Object
            Return SpecificFeature
        End Function

        Public Function Select2(Append As Boolean, Mark As Integer) As Boolean
            Owner.SelectionManager.Add(If(TypeOf SpecificFeature Is IBomFeature, swconst.swSelectType_e.swSelBOMFEATURES, 0), Me, Append, Mark)
            Return True
        End Function

        Private Sub Delete() Implements IDeletable.Delete
            Siblings.Remove(Me)
            TryCast(SpecificFeature, IBomFeature)?.Table?.Delete()
        End Sub
    End Class

    Public Class Feature
        Inherits IFeature
        Public Sub New(Owner As IModelDoc2, Name As String, TypeName As String)
            MyBase.New(Owner, Name, TypeName)
        End Sub
    End Class

    Public Class IBaseFlangeFeatureData
        Public Thickness As Double
    End Class

    Public Class BodyFolder
        Public BodyCount As Integer
        Public Function GetBodyCount() As Integer
            Return BodyCount
        End Function
    End Class

End Namespace
