Option Strict On
Option Explicit On


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
Friend Class ProjectResources

    ''' <summary>
    ''' Filled lazily by ResourceManager on first access and then reused for every lookup.
    ''' </summary>
    Private Shared resourceMan As Global.System.Resources.ResourceManager

    ''' <summary>
    ''' Nothing means lookups fall back to the current thread's CurrentUICulture.
    ''' </summary>
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo

    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")> _
    Friend Sub New()
        MyBase.New()
    End Sub

    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            ' There is no lock, so two threads that reach the first access together may each
            ' build a manager; the last assignment is the one kept.
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                ' The base name must match the embedded resource's manifest name exactly, or
                ' every GetObject call throws MissingManifestResourceException.
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Renvarex.ProcessNavigator.MappingEdition.Properties.ProjectResources", GetType(ProjectResources).Assembly)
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
            ' Setting this affects every later lookup through this class, across all threads.
            resourceCulture = value
        End Set
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property ConxPoint() As System.Drawing.Bitmap
        Get
            ' The key must match the resource entry's name. An unknown key yields Nothing,
            ' which the cast below passes through unchanged.
            Dim obj As Object = ResourceManager.GetObject("ConxPoint", resourceCulture)
            ' A stored object that is not a Bitmap makes this cast throw InvalidCastException.
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property VisioActivity() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("VisioActivity", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property VisioDecision() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("VisioDecision", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property VisioExternalDeliverable() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("VisioExternalDeliverable", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property

    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property VisioInternalDeliverable() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("VisioInternalDeliverable", resourceCulture)
            Return CType(obj, System.Drawing.Bitmap)
        End Get
    End Property
End Class
