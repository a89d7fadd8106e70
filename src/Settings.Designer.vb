Option Strict On
Option Explicit On

<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "10.0.0.0")>  _
Partial Friend NotInheritable Class app
    Inherits Global.System.Configuration.ApplicationSettingsBase
    
    Private Shared defaultInstance As app = CType(Global.System.Configuration.ApplicationSettingsBase.Synchronized(New app), app)
    
    Public Shared ReadOnly Property [Default]() As app
        Get
            Return defaultInstance
        End Get
    End Property
End Class


Friend Module MyAppSettingsModule
    
    Friend g_AppSettings As clsSettings = clsSettings.LoadSettings()
End Module
