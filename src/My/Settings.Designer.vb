Namespace My
    
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "16.10.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\ProgramData\SOLIDWORKS\SOLIDWORKS 2024\lang\german\sheetformat\a0 - din.slddrt")>  _
        Public Property VorlageA0() As String
            Get
                Return CType(Me("VorlageA0"),String)
            End Get
            Set
                Me("VorlageA0") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\ProgramData\SOLIDWORKS\SOLIDWORKS 2024\lang\german\sheetformat\a1 - din.slddrt")>  _
        Public Property VorlageA1() As String
            Get
                Return CType(Me("VorlageA1"),String)
            End Get
            Set
                Me("VorlageA1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\ProgramData\SOLIDWORKS\SOLIDWORKS 2024\lang\german\sheetformat\a2 - din.slddrt")>  _
        Public Property VorlageA2() As String
            Get
                Return CType(Me("VorlageA2"),String)
            End Get
            Set
                Me("VorlageA2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\ProgramData\SOLIDWORKS\SOLIDWORKS 2024\lang\german\sheetformat\a3 - din.slddrt")>  _
        Public Property VorlageA3() As String
            Get
                Return CType(Me("VorlageA3"),String)
            End Get
            Set
                Me("VorlageA3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\ProgramData\SOLIDWORKS\SOLIDWORKS 2024\lang\german\sheetformat\a4 - din.slddrt")>  _
        Public Property VorlageA4_H() As String
            Get
                Return CType(Me("VorlageA4_H"),String)
            End Get
            Set
                Me("VorlageA4_H") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\Program Files\Dassault Systemes\SOLIDWORKS 3DEXPERIENCE\SOLIDWORKS\lang\german\" & _ 
            "bom-standard.sldbomtbt")>  _
        Public Property StListeA() As String
            Get
                Return CType(Me("StListeA"),String)
            End Get
            Set
                Me("StListeA") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\Program Files\Dassault Systemes\SOLIDWORKS 3DEXPERIENCE\SOLIDWORKS\lang\german\" & _ 
            "bom-all.sldbomtbt")>  _
        Public Property StListeB() As String
            Get
                Return CType(Me("StListeB"),String)
            End Get
            Set
                Me("StListeB") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\Program Files\Dassault Systemes\SOLIDWORKS 3DEXPERIENCE\SOLIDWORKS\lang\german\" & _ 
            "bom-material.sldbomtbt")>  _
        Public Property StListeC() As String
            Get
                Return CType(Me("StListeC"),String)
            End Get
            Set
                Me("StListeC") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblA_8() As String
            Get
                Return CType(Me("EigTblA_8"),String)
            End Get
            Set
                Me("EigTblA_8") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblA_9() As String
            Get
                Return CType(Me("EigTblA_9"),String)
            End Get
            Set
                Me("EigTblA_9") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_0() As String
            Get
                Return CType(Me("EigTblB_0"),String)
            End Get
            Set
                Me("EigTblB_0") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_1() As String
            Get
                Return CType(Me("EigTblB_1"),String)
            End Get
            Set
                Me("EigTblB_1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_2() As String
            Get
                Return CType(Me("EigTblB_2"),String)
            End Get
            Set
                Me("EigTblB_2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_3() As String
            Get
                Return CType(Me("EigTblB_3"),String)
            End Get
            Set
                Me("EigTblB_3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_4() As String
            Get
                Return CType(Me("EigTblB_4"),String)
            End Get
            Set
                Me("EigTblB_4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_5() As String
            Get
                Return CType(Me("EigTblB_5"),String)
            End Get
            Set
                Me("EigTblB_5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_6() As String
            Get
                Return CType(Me("EigTblB_6"),String)
            End Get
            Set
                Me("EigTblB_6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_7() As String
            Get
                Return CType(Me("EigTblB_7"),String)
            End Get
            Set
                Me("EigTblB_7") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_8() As String
            Get
                Return CType(Me("EigTblB_8"),String)
            End Get
            Set
                Me("EigTblB_8") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblB_9() As String
            Get
                Return CType(Me("EigTblB_9"),String)
            End Get
            Set
                Me("EigTblB_9") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_0() As String
            Get
                Return CType(Me("EigTblC_0"),String)
            End Get
            Set
                Me("EigTblC_0") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_1() As String
            Get
                Return CType(Me("EigTblC_1"),String)
            End Get
            Set
                Me("EigTblC_1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_2() As String
            Get
                Return CType(Me("EigTblC_2"),String)
            End Get
            Set
                Me("EigTblC_2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_3() As String
            Get
                Return CType(Me("EigTblC_3"),String)
            End Get
            Set
                Me("EigTblC_3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_4() As String
            Get
                Return CType(Me("EigTblC_4"),String)
            End Get
            Set
                Me("EigTblC_4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_5() As String
            Get
                Return CType(Me("EigTblC_5"),String)
            End Get
            Set
                Me("EigTblC_5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_6() As String
            Get
                Return CType(Me("EigTblC_6"),String)
            End Get
            Set
                Me("EigTblC_6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_7() As String
            Get
                Return CType(Me("EigTblC_7"),String)
            End Get
            Set
                Me("EigTblC_7") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_8() As String
            Get
                Return CType(Me("EigTblC_8"),String)
            End Get
            Set
                Me("EigTblC_8") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblC_9() As String
            Get
                Return CType(Me("EigTblC_9"),String)
            End Get
            Set
                Me("EigTblC_9") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:Temp")>  _
        Public Property SpAlsOrd() As String
            Get
                Return CType(Me("SpAlsOrd"),String)
            End Get
            Set
                Me("SpAlsOrd") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("MakroKetteText")>  _
        Public Property MakroSort() As String
            Get
                Return CType(Me("MakroSort"),String)
            End Get
            Set
                Me("MakroSort") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TowarApp.db")>  _
        Public Property ConnString() As String
            Get
                Return CType(Me("ConnString"),String)
            End Get
            Set
                Me("ConnString") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("MakroKetteText")>  _
        Public Property SortierungNach() As String
            Get
                Return CType(Me("SortierungNach"),String)
            End Get
            Set
                Me("SortierungNach") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Den÷30÷SW-Density@")>  _
        Public Property EigTblA_0() As String
            Get
                Return CType(Me("EigTblA_0"),String)
            End Get
            Set
                Me("EigTblA_0") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Gewicht÷30÷SW-Mass@")>  _
        Public Property EigTblA_1() As String
            Get
                Return CType(Me("EigTblA_1"),String)
            End Get
            Set
                Me("EigTblA_1") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Mat÷30÷SW-Material@")>  _
        Public Property EigTblA_2() As String
            Get
                Return CType(Me("EigTblA_2"),String)
            End Get
            Set
                Me("EigTblA_2") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Surf÷30÷SW-SurfaceArea@")>  _
        Public Property EigTblA_3() As String
            Get
                Return CType(Me("EigTblA_3"),String)
            End Get
            Set
                Me("EigTblA_3") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("Vo÷30÷SW-Volumen@")>  _
        Public Property EigTblA_4() As String
            Get
                Return CType(Me("EigTblA_4"),String)
            End Get
            Set
                Me("EigTblA_4") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblA_5() As String
            Get
                Return CType(Me("EigTblA_5"),String)
            End Get
            Set
                Me("EigTblA_5") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblA_6() As String
            Get
                Return CType(Me("EigTblA_6"),String)
            End Get
            Set
                Me("EigTblA_6") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("÷30÷")>  _
        Public Property EigTblA_7() As String
            Get
                Return CType(Me("EigTblA_7"),String)
            End Get
            Set
                Me("EigTblA_7") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("C:\ProgramData\SOLIDWORKS\SOLIDWORKS 2024\lang\german\sheetformat\a4 - portrait.slddr"& _ 
            "t")>  _
        Public Property VorlageA4_V() As String
            Get
                Return CType(Me("VorlageA4_V"),String)
            End Get
            Set
                Me("VorlageA4_V") = value
            End Set
        End Property
    End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.My.MySettings
            Get
                Return Global.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
