Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "9.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings),MySettings)
        
#Region "My.Settings Auto-Save Functionality"
#If _MyType = "WindowsForms" Then
        Private Shared addedHandler As Boolean

        Private Shared addedHandlerLockObject As New Object

        <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Private Shared Sub AutoSaveSettings(ByVal sender As Global.System.Object, ByVal e As Global.System.EventArgs)
            If My.Application.SaveMySettingsOnExit Then
                My.Settings.Save()
            End If
        End Sub
#End If
#End Region
        
        Public Shared ReadOnly Property [Default]() As MySettings
            Get
                
#If _MyType = "WindowsForms" Then
               If Not addedHandler Then
                    SyncLock addedHandlerLockObject
                        If Not addedHandler Then
                            AddHandler My.Application.Shutdown, AddressOf AutoSaveSettings
                            addedHandler = True
                        End If
                    End SyncLock
                End If
#End If
                Return defaultInstance
            End Get
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property SiteServer() As String
            Get
                Return CType(Me("SiteServer"),String)
            End Get
            Set
                Me("SiteServer") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property User() As String
            Get
                Return CType(Me("User"),String)
            End Get
            Set
                Me("User") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Location() As String
            Get
                Return CType(Me("Location"),String)
            End Get
            Set
                Me("Location") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property Name() As String
            Get
                Return CType(Me("Name"),String)
            End Get
            Set
                Me("Name") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property Radio1() As Boolean
            Get
                Return CType(Me("Radio1"),Boolean)
            End Get
            Set
                Me("Radio1") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Radio2() As Boolean
            Get
                Return CType(Me("Radio2"),Boolean)
            End Get
            Set
                Me("Radio2") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Radio3() As Boolean
            Get
                Return CType(Me("Radio3"),Boolean)
            End Get
            Set
                Me("Radio3") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Radio4() As Boolean
            Get
                Return CType(Me("Radio4"),Boolean)
            End Get
            Set
                Me("Radio4") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Radio5() As Boolean
            Get
                Return CType(Me("Radio5"),Boolean)
            End Get
            Set
                Me("Radio5") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Radio6() As Boolean
            Get
                Return CType(Me("Radio6"),Boolean)
            End Get
            Set
                Me("Radio6") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property AIS() As Boolean
            Get
                Return CType(Me("AIS"),Boolean)
            End Get
            Set
                Me("AIS") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property BDP() As Boolean
            Get
                Return CType(Me("BDP"),Boolean)
            End Get
            Set
                Me("BDP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property CAP() As Boolean
            Get
                Return CType(Me("CAP"),Boolean)
            End Get
            Set
                Me("CAP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ClientCount() As Boolean
            Get
                Return CType(Me("ClientCount"),Boolean)
            End Get
            Set
                Me("ClientCount") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property DMP() As Boolean
            Get
                Return CType(Me("DMP"),Boolean)
            End Get
            Set
                Me("DMP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property DP() As Boolean
            Get
                Return CType(Me("DP"),Boolean)
            End Get
            Set
                Me("DP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property FSP() As Boolean
            Get
                Return CType(Me("FSP"),Boolean)
            End Get
            Set
                Me("FSP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property MP() As Boolean
            Get
                Return CType(Me("MP"),Boolean)
            End Get
            Set
                Me("MP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property OOB() As Boolean
            Get
                Return CType(Me("OOB"),Boolean)
            End Get
            Set
                Me("OOB") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property PSP() As Boolean
            Get
                Return CType(Me("PSP"),Boolean)
            End Get
            Set
                Me("PSP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property PXE() As Boolean
            Get
                Return CType(Me("PXE"),Boolean)
            End Get
            Set
                Me("PXE") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property RP() As Boolean
            Get
                Return CType(Me("RP"),Boolean)
            End Get
            Set
                Me("RP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property RS() As Boolean
            Get
                Return CType(Me("RS"),Boolean)
            End Get
            Set
                Me("RS") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property SLP() As Boolean
            Get
                Return CType(Me("SLP"),Boolean)
            End Get
            Set
                Me("SLP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property SUP() As Boolean
            Get
                Return CType(Me("SUP"),Boolean)
            End Get
            Set
                Me("SUP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property SQLServer() As Boolean
            Get
                Return CType(Me("SQLServer"),Boolean)
            End Get
            Set
                Me("SQLServer") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property SMP() As Boolean
            Get
                Return CType(Me("SMP"),Boolean)
            End Get
            Set
                Me("SMP") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property SHV() As Boolean
            Get
                Return CType(Me("SHV"),Boolean)
            End Get
            Set
                Me("SHV") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property FEPRC() As Boolean
            Get
                Return CType(Me("FEPRC"),Boolean)
            End Get
            Set
                Me("FEPRC") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property FEPRS() As Boolean
            Get
                Return CType(Me("FEPRS"),Boolean)
            End Get
            Set
                Me("FEPRS") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("True")>  _
        Public Property FEPDW() As Boolean
            Get
                Return CType(Me("FEPDW"),Boolean)
            End Get
            Set
                Me("FEPDW") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property ServerComponents() As Boolean
            Get
                Return CType(Me("ServerComponents"),Boolean)
            End Get
            Set
                Me("ServerComponents") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property VisioVisible() As Boolean
            Get
                Return CType(Me("VisioVisible"),Boolean)
            End Get
            Set
                Me("VisioVisible") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property VisioOpen() As Boolean
            Get
                Return CType(Me("VisioOpen"),Boolean)
            End Get
            Set
                Me("VisioOpen") = value
            End Set
        End Property
                <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property Debug() As Boolean
            Get
                Return CType(Me("Debug"),Boolean)
            End Get
            Set
                Me("Debug") = value
            End Set
        End Property
            End Class
End Namespace

Namespace My
    
    <Global.Microsoft.VisualBasic.HideModuleNameAttribute(),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()>  _
    Friend Module MySettingsProperty
        
        <Global.System.ComponentModel.Design.HelpKeywordAttribute("My.Settings")>  _
        Friend ReadOnly Property Settings() As Global.SMSMap.My.MySettings
            Get
                Return Global.SMSMap.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
