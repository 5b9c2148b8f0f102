Option Strict On
Option Explicit On


Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "2.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class MmAnalyticViewsAddIn

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Elnerex.MmAnalyticViewsAddIn.MmAnalyticViewsAddIn", GetType(MmAnalyticViewsAddIn).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Analytic Views.
        '''</summary>
        Friend Shared ReadOnly Property DisplayName() As String
            Get
                Return ResourceManager.GetString("DisplayName", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Analytics: unknown attribute.
        '''</summary>
        Friend Shared ReadOnly Property MAError() As String
            Get
                Return ResourceManager.GetString("MAError", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Analytics: topic index out of range.
        '''</summary>
        Friend Shared ReadOnly Property errTopicIndex() As String
            Get
                Return ResourceManager.GetString("errTopicIndex", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Analytics: can't save topicinfo, the view is unknown.
        '''</summary>
        Friend Shared ReadOnly Property errTopicView() As String
            Get
                Return ResourceManager.GetString("errTopicView", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to noimage.png.
        '''</summary>
        Friend Shared ReadOnly Property imgNoimage() As String
            Get
                Return ResourceManager.GetString("imgNoimage", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to New View.
        '''</summary>
        Friend Shared ReadOnly Property mmCommand() As String
            Get
                Return ResourceManager.GetString("mmCommand", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to NewView32.png.
        '''</summary>
        Friend Shared ReadOnly Property mmCommand1Image() As String
            Get
                Return ResourceManager.GetString("mmCommand1Image", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Manage Templates.
        '''</summary>
        Friend Shared ReadOnly Property mmCommand11() As String
            Get
                Return ResourceManager.GetString("mmCommand11", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Add to View.
        '''</summary>
        Friend Shared ReadOnly Property mmCommand2() As String
            Get
                Return ResourceManager.GetString("mmCommand2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to No Saved Views.
        '''</summary>
        Friend Shared ReadOnly Property mmCommand21() As String
            Get
                Return ResourceManager.GetString("mmCommand21", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to AddToView32.png.
        '''</summary>
        Friend Shared ReadOnly Property mmCommand2Image() As String
            Get
                Return ResourceManager.GetString("mmCommand2Image", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Show View.
        '''</summary>
        Friend Shared ReadOnly Property mmCommand3() As String
            Get
                Return ResourceManager.GetString("mmCommand3", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to ShowView32.png.
        '''</summary>
        Friend Shared ReadOnly Property mmCommand3Image() As String
            Get
                Return ResourceManager.GetString("mmCommand3Image", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to A.
        '''</summary>
        Friend Shared ReadOnly Property mmCommandAddKeyTip() As String
            Get
                Return ResourceManager.GetString("mmCommandAddKeyTip", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to N.
        '''</summary>
        Friend Shared ReadOnly Property mmCommandNewKeyTip() As String
            Get
                Return ResourceManager.GetString("mmCommandNewKeyTip", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to V.
        '''</summary>
        Friend Shared ReadOnly Property mmCommandViewKeyTip() As String
            Get
                Return ResourceManager.GetString("mmCommandViewKeyTip", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Makes a new analytic view of the selected topics.
        '''</summary>
        Friend Shared ReadOnly Property ttconnect1() As String
            Get
                Return ResourceManager.GetString("ttconnect1", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Manages the view templates.
        '''</summary>
        Friend Shared ReadOnly Property ttconnect11() As String
            Get
                Return ResourceManager.GetString("ttconnect11", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Shows a saved analytic view of this map.
        '''</summary>
        Friend Shared ReadOnly Property ttconnect2() As String
            Get
                Return ResourceManager.GetString("ttconnect2", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to This map has no saved views.
        '''</summary>
        Friend Shared ReadOnly Property ttconnect21() As String
            Get
                Return ResourceManager.GetString("ttconnect21", resourceCulture)
            End Get
        End Property

        '''<summary>
        '''  Looks up a localized string similar to Adds the selected topics to a saved analytic view.
        '''</summary>
        Friend Shared ReadOnly Property ttconnect3() As String
            Get
                Return ResourceManager.GetString("ttconnect3", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
