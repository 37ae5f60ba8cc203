Option Strict On
Option Explicit On


Namespace My
    
    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "8.0.0.0"),  _
     Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Partial Friend NotInheritable Class MySettings
        Inherits Global.System.Configuration.ApplicationSettingsBase
        
        Private Shared defaultInstance As MySettings = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New MySettings()),MySettings)
        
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
        Public Property svrversion() As String
            Get
                Return CType(Me("svrversion"),String)
            End Get
            Set
                Me("svrversion") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property dontshow() As Integer
            Get
                Return CType(Me("dontshow"),Integer)
            End Get
            Set
                Me("dontshow") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property oPath() As String
            Get
                Return CType(Me("oPath"),String)
            End Get
            Set
                Me("oPath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("0")>  _
        Public Property srvver() As Integer
            Get
                Return CType(Me("srvver"),Integer)
            End Get
            Set
                Me("srvver") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property biosavepath() As String
            Get
                Return CType(Me("biosavepath"),String)
            End Get
            Set
                Me("biosavepath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property biosave() As Boolean
            Get
                Return CType(Me("biosave"),Boolean)
            End Get
            Set
                Me("biosave") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property blockthres() As Integer
            Get
                Return CType(Me("blockthres"),Integer)
            End Get
            Set
                Me("blockthres") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property smtp() As String
            Get
                Return CType(Me("smtp"),String)
            End Get
            Set
                Me("smtp") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("25")>  _
        Public Property smtpport() As Integer
            Get
                Return CType(Me("smtpport"),Integer)
            End Get
            Set
                Me("smtpport") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property eFrom() As String
            Get
                Return CType(Me("eFrom"),String)
            End Get
            Set
                Me("eFrom") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("IExplore.exe")>  _
        Public Property biobrowser() As String
            Get
                Return CType(Me("biobrowser"),String)
            End Get
            Set
                Me("biobrowser") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property thUserActivity() As Integer
            Get
                Return CType(Me("thUserActivity"),Integer)
            End Get
            Set
                Me("thUserActivity") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("500")>  _
        Public Property thDriveSpace() As Integer
            Get
                Return CType(Me("thDriveSpace"),Integer)
            End Get
            Set
                Me("thDriveSpace") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property chkDS() As Boolean
            Get
                Return CType(Me("chkDS"),Boolean)
            End Get
            Set
                Me("chkDS") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property chkUA() As Boolean
            Get
                Return CType(Me("chkUA"),Boolean)
            End Get
            Set
                Me("chkUA") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("30")>  _
        Public Property thWorkload() As Integer
            Get
                Return CType(Me("thWorkload"),Integer)
            End Get
            Set
                Me("thWorkload") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property chkWL() As Boolean
            Get
                Return CType(Me("chkWL"),Boolean)
            End Get
            Set
                Me("chkWL") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property thSendTo() As String
            Get
                Return CType(Me("thSendTo"),String)
            End Get
            Set
                Me("thSendTo") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property CHKiSQL() As Boolean
            Get
                Return CType(Me("CHKiSQL"),Boolean)
            End Get
            Set
                Me("CHKiSQL") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("*[@]*[.]*")>  _
        Public Property ValidPattern() As String
            Get
                Return CType(Me("ValidPattern"),String)
            End Get
            Set
                Me("ValidPattern") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property useemail() As Boolean
            Get
                Return CType(Me("useemail"),Boolean)
            End Get
            Set
                Me("useemail") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("")>  _
        Public Property scriptpath() As String
            Get
                Return CType(Me("scriptpath"),String)
            End Get
            Set
                Me("scriptpath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property scDefault() As Boolean
            Get
                Return CType(Me("scDefault"),Boolean)
            End Get
            Set
                Me("scDefault") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property scUnicode() As Boolean
            Get
                Return CType(Me("scUnicode"),Boolean)
            End Get
            Set
                Me("scUnicode") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property drops() As Boolean
            Get
                Return CType(Me("drops"),Boolean)
            End Get
            Set
                Me("drops") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property perm() As Boolean
            Get
                Return CType(Me("perm"),Boolean)
            End Get
            Set
                Me("perm") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property sepDrop() As Boolean
            Get
                Return CType(Me("sepDrop"),Boolean)
            End Get
            Set
                Me("sepDrop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property sepOneDrop() As Boolean
            Get
                Return CType(Me("sepOneDrop"),Boolean)
            End Get
            Set
                Me("sepOneDrop") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property sepfolders() As Boolean
            Get
                Return CType(Me("sepfolders"),Boolean)
            End Get
            Set
                Me("sepfolders") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property onefile() As Boolean
            Get
                Return CType(Me("onefile"),Boolean)
            End Get
            Set
                Me("onefile") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property bio() As Boolean
            Get
                Return CType(Me("bio"),Boolean)
            End Get
            Set
                Me("bio") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property uddt() As Boolean
            Get
                Return CType(Me("uddt"),Boolean)
            End Get
            Set
                Me("uddt") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property writeWTinfo() As Boolean
            Get
                Return CType(Me("writeWTinfo"),Boolean)
            End Get
            Set
                Me("writeWTinfo") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("False")>  _
        Public Property zdos() As Boolean
            Get
                Return CType(Me("zdos"),Boolean)
            End Get
            Set
                Me("zdos") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("*[0-9]*")>  _
        Public Property ValidThreshold() As String
            Get
                Return CType(Me("ValidThreshold"),String)
            End Get
            Set
                Me("ValidThreshold") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TableCreateDate~tblextprop~TableSize~TableSchema~TableDepends~FindForeignKeyTable~Tab"& _ 
            "leDefaults~TableRules~Triggers~TableIndexes~sTblCode")>  _
        Public Property sTableScripts() As String
            Get
                Return CType(Me("sTableScripts"),String)
            End Get
            Set
                Me("sTableScripts") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TableCreateDate~ViewRPT~TableIndexes~TableDepends~sViewScript")>  _
        Public Property sViewScripts() As String
            Get
                Return CType(Me("sViewScripts"),String)
            End Get
            Set
                Me("sViewScripts") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TableCreateDate~ProcParamsRPT~TableDepends~ProcTextRPT")>  _
        Public Property sProcScripts() As String
            Get
                Return CType(Me("sProcScripts"),String)
            End Get
            Set
                Me("sProcScripts") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("TableCreateDate~FunctionParamsRPT~TableDepends~ProcTextRPT")>  _
        Public Property sFunctionScripts() As String
            Get
                Return CType(Me("sFunctionScripts"),String)
            End Get
            Set
                Me("sFunctionScripts") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("\data\ds3.txt")>  _
        Public Property ds3FilePath() As String
            Get
                Return CType(Me("ds3FilePath"),String)
            End Get
            Set
                Me("ds3FilePath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("\data\Xschema.ini")>  _
        Public Property xSchema() As String
            Get
                Return CType(Me("xSchema"),String)
            End Get
            Set
                Me("xSchema") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("\tempbin\ConnectionStats.htm")>  _
        Public Property cnnstatspath() As String
            Get
                Return CType(Me("cnnstatspath"),String)
            End Get
            Set
                Me("cnnstatspath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("\tempbin")>  _
        Public Property tempfolderpath() As String
            Get
                Return CType(Me("tempfolderpath"),String)
            End Get
            Set
                Me("tempfolderpath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("\c7f\odregsvr.odx")>  _
        Public Property odregfilepath() As String
            Get
                Return CType(Me("odregfilepath"),String)
            End Get
            Set
                Me("odregfilepath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("\tempbin\ruc.html")>  _
        Public Property rucpath() As String
            Get
                Return CType(Me("rucpath"),String)
            End Get
            Set
                Me("rucpath") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("SQL SPY by Sample Author ")>  _
        Public Property mAppHeaderText() As String
            Get
                Return CType(Me("mAppHeaderText"),String)
            End Get
            Set
                Me("mAppHeaderText") = value
            End Set
        End Property
        
        <Global.System.Configuration.UserScopedSettingAttribute(),  _
         Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
         Global.System.Configuration.DefaultSettingValueAttribute("55dfnhaTbbf*&nf")>  _
        Public Property mModLevel() As String
            Get
                Return CType(Me("mModLevel"),String)
            End Get
            Set
                Me("mModLevel") = value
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
        Friend ReadOnly Property Settings() As Global.Dramevio.My.MySettings
            Get
                Return Global.Dramevio.My.MySettings.Default
            End Get
        End Property
    End Module
End Namespace
