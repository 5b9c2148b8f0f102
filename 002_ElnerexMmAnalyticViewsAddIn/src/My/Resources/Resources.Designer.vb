Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource module, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Elnerex.MmAnalyticViewsAddIn.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Analytics: view index out of range:.
        '''</summary>
        Friend ReadOnly Property errIndex() As String
            Get
                Return ResourceManager.GetString("errIndex", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Templates.
        '''</summary>
        Friend ReadOnly Property fileLocal() As String
            Get
                Return ResourceManager.GetString("fileLocal", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to AnalyticViews.xml.
        '''</summary>
        Friend ReadOnly Property fileViews() As String
            Get
                Return ResourceManager.GetString("fileViews", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Analytic view templates.
        '''</summary>
        Friend ReadOnly Property xmlcomment() As String
            Get
                Return ResourceManager.GetString("xmlcomment", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
