Option Strict On
Option Explicit On

Imports System


'''<summary>
'''  A strongly-typed resource class, for looking up localized strings, etc.
'''</summary>
<Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
 Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
Friend Class ProjectResources
    
    Private Shared resourceMan As Global.System.Resources.ResourceManager
    
    Private Shared resourceCulture As Global.System.Globalization.CultureInfo
    
    <Global.System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")>  _
    Friend Sub New()
        MyBase.New
    End Sub
    
    '''<summary>
    '''  Returns the cached ResourceManager instance used by this class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
        Get
            If Object.ReferenceEquals(resourceMan, Nothing) Then
                Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Renvarex.ProcessNavigator.AnalystEdition.ProjectResources", GetType(ProjectResources).Assembly)
                resourceMan = temp
            End If
            Return resourceMan
        End Get
    End Property
    
    '''<summary>
    '''  Overrides the current thread's CurrentUICulture property for all
    '''  resource lookups using this strongly typed resource class.
    '''</summary>
    <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
    Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
        Get
            Return resourceCulture
        End Get
        Set
            resourceCulture = value
        End Set
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1601() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1601", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1602() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1602", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1603() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1603", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1604() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1604", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1702() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1702", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1703() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1703", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1801() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1801", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1802() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1802", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1901() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1901", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1902() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1902", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1903() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1903", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1904() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1904", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1905() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1905", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1906() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1906", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1907() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1907", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1908() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1908", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1909() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1909", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property bmp1910() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("bmp1910", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property imgRotation() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("imgRotation", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property mimgOpen() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("mimgOpen", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    '''<summary>
    '''  Looks up a localized resource of type System.Drawing.Bitmap.
    '''</summary>
    Friend Shared ReadOnly Property mimgSave() As System.Drawing.Bitmap
        Get
            Dim obj As Object = ResourceManager.GetObject("mimgSave", resourceCulture)
            Return CType(obj,System.Drawing.Bitmap)
        End Get
    End Property
    
    Friend Shared ReadOnly Property sr4012() As String
        Get
            Return ResourceManager.GetString("sr4012", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1001() As String
        Get
            Return ResourceManager.GetString("str1001", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1002() As String
        Get
            Return ResourceManager.GetString("str1002", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1003() As String
        Get
            Return ResourceManager.GetString("str1003", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1004() As String
        Get
            Return ResourceManager.GetString("str1004", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1005() As String
        Get
            Return ResourceManager.GetString("str1005", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1006() As String
        Get
            Return ResourceManager.GetString("str1006", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1007() As String
        Get
            Return ResourceManager.GetString("str1007", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1008() As String
        Get
            Return ResourceManager.GetString("str1008", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1009() As String
        Get
            Return ResourceManager.GetString("str1009", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str101() As String
        Get
            Return ResourceManager.GetString("str101", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1010() As String
        Get
            Return ResourceManager.GetString("str1010", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1011() As String
        Get
            Return ResourceManager.GetString("str1011", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1012() As String
        Get
            Return ResourceManager.GetString("str1012", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1013() As String
        Get
            Return ResourceManager.GetString("str1013", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1014() As String
        Get
            Return ResourceManager.GetString("str1014", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1016() As String
        Get
            Return ResourceManager.GetString("str1016", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1018() As String
        Get
            Return ResourceManager.GetString("str1018", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1019() As String
        Get
            Return ResourceManager.GetString("str1019", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1020() As String
        Get
            Return ResourceManager.GetString("str1020", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1021() As String
        Get
            Return ResourceManager.GetString("str1021", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1022() As String
        Get
            Return ResourceManager.GetString("str1022", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1023() As String
        Get
            Return ResourceManager.GetString("str1023", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1024() As String
        Get
            Return ResourceManager.GetString("str1024", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1025() As String
        Get
            Return ResourceManager.GetString("str1025", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1026() As String
        Get
            Return ResourceManager.GetString("str1026", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1027() As String
        Get
            Return ResourceManager.GetString("str1027", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1028() As String
        Get
            Return ResourceManager.GetString("str1028", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1029() As String
        Get
            Return ResourceManager.GetString("str1029", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1030() As String
        Get
            Return ResourceManager.GetString("str1030", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1031() As String
        Get
            Return ResourceManager.GetString("str1031", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1032() As String
        Get
            Return ResourceManager.GetString("str1032", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1033() As String
        Get
            Return ResourceManager.GetString("str1033", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1034() As String
        Get
            Return ResourceManager.GetString("str1034", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1035() As String
        Get
            Return ResourceManager.GetString("str1035", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1036() As String
        Get
            Return ResourceManager.GetString("str1036", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1037() As String
        Get
            Return ResourceManager.GetString("str1037", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1038() As String
        Get
            Return ResourceManager.GetString("str1038", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1039() As String
        Get
            Return ResourceManager.GetString("str1039", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str104() As String
        Get
            Return ResourceManager.GetString("str104", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1040() As String
        Get
            Return ResourceManager.GetString("str1040", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1043() As String
        Get
            Return ResourceManager.GetString("str1043", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1045() As String
        Get
            Return ResourceManager.GetString("str1045", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1046() As String
        Get
            Return ResourceManager.GetString("str1046", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1047() As String
        Get
            Return ResourceManager.GetString("str1047", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1048() As String
        Get
            Return ResourceManager.GetString("str1048", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1049() As String
        Get
            Return ResourceManager.GetString("str1049", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1062() As String
        Get
            Return ResourceManager.GetString("str1062", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1063() As String
        Get
            Return ResourceManager.GetString("str1063", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1064() As String
        Get
            Return ResourceManager.GetString("str1064", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1065() As String
        Get
            Return ResourceManager.GetString("str1065", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1067() As String
        Get
            Return ResourceManager.GetString("str1067", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1068() As String
        Get
            Return ResourceManager.GetString("str1068", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1069() As String
        Get
            Return ResourceManager.GetString("str1069", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1070() As String
        Get
            Return ResourceManager.GetString("str1070", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1071() As String
        Get
            Return ResourceManager.GetString("str1071", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1072() As String
        Get
            Return ResourceManager.GetString("str1072", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1073() As String
        Get
            Return ResourceManager.GetString("str1073", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1074() As String
        Get
            Return ResourceManager.GetString("str1074", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1075() As String
        Get
            Return ResourceManager.GetString("str1075", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1076() As String
        Get
            Return ResourceManager.GetString("str1076", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1077() As String
        Get
            Return ResourceManager.GetString("str1077", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1078() As String
        Get
            Return ResourceManager.GetString("str1078", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1079() As String
        Get
            Return ResourceManager.GetString("str1079", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1080() As String
        Get
            Return ResourceManager.GetString("str1080", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1081() As String
        Get
            Return ResourceManager.GetString("str1081", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1082() As String
        Get
            Return ResourceManager.GetString("str1082", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1083() As String
        Get
            Return ResourceManager.GetString("str1083", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1084() As String
        Get
            Return ResourceManager.GetString("str1084", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1085() As String
        Get
            Return ResourceManager.GetString("str1085", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1086() As String
        Get
            Return ResourceManager.GetString("str1086", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1087() As String
        Get
            Return ResourceManager.GetString("str1087", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1101() As String
        Get
            Return ResourceManager.GetString("str1101", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1102() As String
        Get
            Return ResourceManager.GetString("str1102", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1103() As String
        Get
            Return ResourceManager.GetString("str1103", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str150() As String
        Get
            Return ResourceManager.GetString("str150", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1502() As String
        Get
            Return ResourceManager.GetString("str1502", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1503() As String
        Get
            Return ResourceManager.GetString("str1503", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1504() As String
        Get
            Return ResourceManager.GetString("str1504", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1505() As String
        Get
            Return ResourceManager.GetString("str1505", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1506() As String
        Get
            Return ResourceManager.GetString("str1506", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1507() As String
        Get
            Return ResourceManager.GetString("str1507", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1508() As String
        Get
            Return ResourceManager.GetString("str1508", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1509() As String
        Get
            Return ResourceManager.GetString("str1509", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str151() As String
        Get
            Return ResourceManager.GetString("str151", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1510() As String
        Get
            Return ResourceManager.GetString("str1510", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1511() As String
        Get
            Return ResourceManager.GetString("str1511", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1512() As String
        Get
            Return ResourceManager.GetString("str1512", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str1513() As String
        Get
            Return ResourceManager.GetString("str1513", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str152() As String
        Get
            Return ResourceManager.GetString("str152", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str153() As String
        Get
            Return ResourceManager.GetString("str153", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str154() As String
        Get
            Return ResourceManager.GetString("str154", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2000() As String
        Get
            Return ResourceManager.GetString("str2000", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2001() As String
        Get
            Return ResourceManager.GetString("str2001", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2002() As String
        Get
            Return ResourceManager.GetString("str2002", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2003() As String
        Get
            Return ResourceManager.GetString("str2003", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2004() As String
        Get
            Return ResourceManager.GetString("str2004", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2005() As String
        Get
            Return ResourceManager.GetString("str2005", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2006() As String
        Get
            Return ResourceManager.GetString("str2006", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2007() As String
        Get
            Return ResourceManager.GetString("str2007", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2008() As String
        Get
            Return ResourceManager.GetString("str2008", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2009() As String
        Get
            Return ResourceManager.GetString("str2009", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2010() As String
        Get
            Return ResourceManager.GetString("str2010", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2011() As String
        Get
            Return ResourceManager.GetString("str2011", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2201() As String
        Get
            Return ResourceManager.GetString("str2201", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2202() As String
        Get
            Return ResourceManager.GetString("str2202", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2203() As String
        Get
            Return ResourceManager.GetString("str2203", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2204() As String
        Get
            Return ResourceManager.GetString("str2204", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2205() As String
        Get
            Return ResourceManager.GetString("str2205", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2206() As String
        Get
            Return ResourceManager.GetString("str2206", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2207() As String
        Get
            Return ResourceManager.GetString("str2207", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2208() As String
        Get
            Return ResourceManager.GetString("str2208", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2211() As String
        Get
            Return ResourceManager.GetString("str2211", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2212() As String
        Get
            Return ResourceManager.GetString("str2212", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2213() As String
        Get
            Return ResourceManager.GetString("str2213", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2214() As String
        Get
            Return ResourceManager.GetString("str2214", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2215() As String
        Get
            Return ResourceManager.GetString("str2215", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2216() As String
        Get
            Return ResourceManager.GetString("str2216", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2217() As String
        Get
            Return ResourceManager.GetString("str2217", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2218() As String
        Get
            Return ResourceManager.GetString("str2218", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2219() As String
        Get
            Return ResourceManager.GetString("str2219", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2220() As String
        Get
            Return ResourceManager.GetString("str2220", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2221() As String
        Get
            Return ResourceManager.GetString("str2221", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2223() As String
        Get
            Return ResourceManager.GetString("str2223", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2224() As String
        Get
            Return ResourceManager.GetString("str2224", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2225() As String
        Get
            Return ResourceManager.GetString("str2225", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2226() As String
        Get
            Return ResourceManager.GetString("str2226", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2227() As String
        Get
            Return ResourceManager.GetString("str2227", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2228() As String
        Get
            Return ResourceManager.GetString("str2228", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2229() As String
        Get
            Return ResourceManager.GetString("str2229", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2230() As String
        Get
            Return ResourceManager.GetString("str2230", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2231() As String
        Get
            Return ResourceManager.GetString("str2231", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2232() As String
        Get
            Return ResourceManager.GetString("str2232", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2233() As String
        Get
            Return ResourceManager.GetString("str2233", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2234() As String
        Get
            Return ResourceManager.GetString("str2234", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2235() As String
        Get
            Return ResourceManager.GetString("str2235", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2236() As String
        Get
            Return ResourceManager.GetString("str2236", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2237() As String
        Get
            Return ResourceManager.GetString("str2237", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2238() As String
        Get
            Return ResourceManager.GetString("str2238", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2239() As String
        Get
            Return ResourceManager.GetString("str2239", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2240() As String
        Get
            Return ResourceManager.GetString("str2240", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2252() As String
        Get
            Return ResourceManager.GetString("str2252", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2253() As String
        Get
            Return ResourceManager.GetString("str2253", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2254() As String
        Get
            Return ResourceManager.GetString("str2254", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2255() As String
        Get
            Return ResourceManager.GetString("str2255", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2256() As String
        Get
            Return ResourceManager.GetString("str2256", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2268() As String
        Get
            Return ResourceManager.GetString("str2268", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2301() As String
        Get
            Return ResourceManager.GetString("str2301", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2302() As String
        Get
            Return ResourceManager.GetString("str2302", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2303() As String
        Get
            Return ResourceManager.GetString("str2303", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2304() As String
        Get
            Return ResourceManager.GetString("str2304", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2305() As String
        Get
            Return ResourceManager.GetString("str2305", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2306() As String
        Get
            Return ResourceManager.GetString("str2306", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2307() As String
        Get
            Return ResourceManager.GetString("str2307", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2308() As String
        Get
            Return ResourceManager.GetString("str2308", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2309() As String
        Get
            Return ResourceManager.GetString("str2309", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2310() As String
        Get
            Return ResourceManager.GetString("str2310", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2311() As String
        Get
            Return ResourceManager.GetString("str2311", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2312() As String
        Get
            Return ResourceManager.GetString("str2312", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2313() As String
        Get
            Return ResourceManager.GetString("str2313", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2316() As String
        Get
            Return ResourceManager.GetString("str2316", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2317() As String
        Get
            Return ResourceManager.GetString("str2317", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2319() As String
        Get
            Return ResourceManager.GetString("str2319", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2320() As String
        Get
            Return ResourceManager.GetString("str2320", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2321() As String
        Get
            Return ResourceManager.GetString("str2321", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2322() As String
        Get
            Return ResourceManager.GetString("str2322", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2323() As String
        Get
            Return ResourceManager.GetString("str2323", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2324() As String
        Get
            Return ResourceManager.GetString("str2324", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2325() As String
        Get
            Return ResourceManager.GetString("str2325", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2326() As String
        Get
            Return ResourceManager.GetString("str2326", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2327() As String
        Get
            Return ResourceManager.GetString("str2327", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2328() As String
        Get
            Return ResourceManager.GetString("str2328", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2329() As String
        Get
            Return ResourceManager.GetString("str2329", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2330() As String
        Get
            Return ResourceManager.GetString("str2330", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2331() As String
        Get
            Return ResourceManager.GetString("str2331", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2332() As String
        Get
            Return ResourceManager.GetString("str2332", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2333() As String
        Get
            Return ResourceManager.GetString("str2333", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2334() As String
        Get
            Return ResourceManager.GetString("str2334", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2335() As String
        Get
            Return ResourceManager.GetString("str2335", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2336() As String
        Get
            Return ResourceManager.GetString("str2336", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2337() As String
        Get
            Return ResourceManager.GetString("str2337", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2338() As String
        Get
            Return ResourceManager.GetString("str2338", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2339() As String
        Get
            Return ResourceManager.GetString("str2339", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2340() As String
        Get
            Return ResourceManager.GetString("str2340", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2351() As String
        Get
            Return ResourceManager.GetString("str2351", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2352() As String
        Get
            Return ResourceManager.GetString("str2352", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2353() As String
        Get
            Return ResourceManager.GetString("str2353", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2354() As String
        Get
            Return ResourceManager.GetString("str2354", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2355() As String
        Get
            Return ResourceManager.GetString("str2355", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2356() As String
        Get
            Return ResourceManager.GetString("str2356", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2357() As String
        Get
            Return ResourceManager.GetString("str2357", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2358() As String
        Get
            Return ResourceManager.GetString("str2358", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2359() As String
        Get
            Return ResourceManager.GetString("str2359", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2360() As String
        Get
            Return ResourceManager.GetString("str2360", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2361() As String
        Get
            Return ResourceManager.GetString("str2361", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2362() As String
        Get
            Return ResourceManager.GetString("str2362", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2363() As String
        Get
            Return ResourceManager.GetString("str2363", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2364() As String
        Get
            Return ResourceManager.GetString("str2364", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2365() As String
        Get
            Return ResourceManager.GetString("str2365", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2366() As String
        Get
            Return ResourceManager.GetString("str2366", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2367() As String
        Get
            Return ResourceManager.GetString("str2367", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2370() As String
        Get
            Return ResourceManager.GetString("str2370", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2371() As String
        Get
            Return ResourceManager.GetString("str2371", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2372() As String
        Get
            Return ResourceManager.GetString("str2372", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2373() As String
        Get
            Return ResourceManager.GetString("str2373", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2374() As String
        Get
            Return ResourceManager.GetString("str2374", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2375() As String
        Get
            Return ResourceManager.GetString("str2375", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2376() As String
        Get
            Return ResourceManager.GetString("str2376", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2377() As String
        Get
            Return ResourceManager.GetString("str2377", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2378() As String
        Get
            Return ResourceManager.GetString("str2378", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2379() As String
        Get
            Return ResourceManager.GetString("str2379", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2380() As String
        Get
            Return ResourceManager.GetString("str2380", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2381() As String
        Get
            Return ResourceManager.GetString("str2381", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2382() As String
        Get
            Return ResourceManager.GetString("str2382", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2383() As String
        Get
            Return ResourceManager.GetString("str2383", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2384() As String
        Get
            Return ResourceManager.GetString("str2384", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2385() As String
        Get
            Return ResourceManager.GetString("str2385", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2386() As String
        Get
            Return ResourceManager.GetString("str2386", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2387() As String
        Get
            Return ResourceManager.GetString("str2387", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2388() As String
        Get
            Return ResourceManager.GetString("str2388", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2389() As String
        Get
            Return ResourceManager.GetString("str2389", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2390() As String
        Get
            Return ResourceManager.GetString("str2390", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2391() As String
        Get
            Return ResourceManager.GetString("str2391", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2392() As String
        Get
            Return ResourceManager.GetString("str2392", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2393() As String
        Get
            Return ResourceManager.GetString("str2393", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2394() As String
        Get
            Return ResourceManager.GetString("str2394", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2395() As String
        Get
            Return ResourceManager.GetString("str2395", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2396() As String
        Get
            Return ResourceManager.GetString("str2396", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2397() As String
        Get
            Return ResourceManager.GetString("str2397", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2398() As String
        Get
            Return ResourceManager.GetString("str2398", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2401() As String
        Get
            Return ResourceManager.GetString("str2401", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2402() As String
        Get
            Return ResourceManager.GetString("str2402", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2403() As String
        Get
            Return ResourceManager.GetString("str2403", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2405() As String
        Get
            Return ResourceManager.GetString("str2405", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2406() As String
        Get
            Return ResourceManager.GetString("str2406", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2407() As String
        Get
            Return ResourceManager.GetString("str2407", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2408() As String
        Get
            Return ResourceManager.GetString("str2408", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2409() As String
        Get
            Return ResourceManager.GetString("str2409", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2410() As String
        Get
            Return ResourceManager.GetString("str2410", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2411() As String
        Get
            Return ResourceManager.GetString("str2411", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2412() As String
        Get
            Return ResourceManager.GetString("str2412", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2413() As String
        Get
            Return ResourceManager.GetString("str2413", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2414() As String
        Get
            Return ResourceManager.GetString("str2414", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2415() As String
        Get
            Return ResourceManager.GetString("str2415", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2416() As String
        Get
            Return ResourceManager.GetString("str2416", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2417() As String
        Get
            Return ResourceManager.GetString("str2417", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2418() As String
        Get
            Return ResourceManager.GetString("str2418", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2419() As String
        Get
            Return ResourceManager.GetString("str2419", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2420() As String
        Get
            Return ResourceManager.GetString("str2420", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2421() As String
        Get
            Return ResourceManager.GetString("str2421", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2422() As String
        Get
            Return ResourceManager.GetString("str2422", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2430() As String
        Get
            Return ResourceManager.GetString("str2430", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2431() As String
        Get
            Return ResourceManager.GetString("str2431", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2432() As String
        Get
            Return ResourceManager.GetString("str2432", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2433() As String
        Get
            Return ResourceManager.GetString("str2433", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2434() As String
        Get
            Return ResourceManager.GetString("str2434", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2435() As String
        Get
            Return ResourceManager.GetString("str2435", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2436() As String
        Get
            Return ResourceManager.GetString("str2436", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2437() As String
        Get
            Return ResourceManager.GetString("str2437", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2451() As String
        Get
            Return ResourceManager.GetString("str2451", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2455() As String
        Get
            Return ResourceManager.GetString("str2455", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2456() As String
        Get
            Return ResourceManager.GetString("str2456", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2457() As String
        Get
            Return ResourceManager.GetString("str2457", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2458() As String
        Get
            Return ResourceManager.GetString("str2458", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2460() As String
        Get
            Return ResourceManager.GetString("str2460", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2461() As String
        Get
            Return ResourceManager.GetString("str2461", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2462() As String
        Get
            Return ResourceManager.GetString("str2462", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2463() As String
        Get
            Return ResourceManager.GetString("str2463", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2464() As String
        Get
            Return ResourceManager.GetString("str2464", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2465() As String
        Get
            Return ResourceManager.GetString("str2465", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2466() As String
        Get
            Return ResourceManager.GetString("str2466", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2467() As String
        Get
            Return ResourceManager.GetString("str2467", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2468() As String
        Get
            Return ResourceManager.GetString("str2468", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2469() As String
        Get
            Return ResourceManager.GetString("str2469", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2470() As String
        Get
            Return ResourceManager.GetString("str2470", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2471() As String
        Get
            Return ResourceManager.GetString("str2471", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2472() As String
        Get
            Return ResourceManager.GetString("str2472", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2473() As String
        Get
            Return ResourceManager.GetString("str2473", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2474() As String
        Get
            Return ResourceManager.GetString("str2474", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2475() As String
        Get
            Return ResourceManager.GetString("str2475", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2476() As String
        Get
            Return ResourceManager.GetString("str2476", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2477() As String
        Get
            Return ResourceManager.GetString("str2477", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2478() As String
        Get
            Return ResourceManager.GetString("str2478", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2479() As String
        Get
            Return ResourceManager.GetString("str2479", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2480() As String
        Get
            Return ResourceManager.GetString("str2480", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2481() As String
        Get
            Return ResourceManager.GetString("str2481", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2482() As String
        Get
            Return ResourceManager.GetString("str2482", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2483() As String
        Get
            Return ResourceManager.GetString("str2483", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2484() As String
        Get
            Return ResourceManager.GetString("str2484", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2485() As String
        Get
            Return ResourceManager.GetString("str2485", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2486() As String
        Get
            Return ResourceManager.GetString("str2486", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2487() As String
        Get
            Return ResourceManager.GetString("str2487", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2488() As String
        Get
            Return ResourceManager.GetString("str2488", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2489() As String
        Get
            Return ResourceManager.GetString("str2489", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2501() As String
        Get
            Return ResourceManager.GetString("str2501", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2502() As String
        Get
            Return ResourceManager.GetString("str2502", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2503() As String
        Get
            Return ResourceManager.GetString("str2503", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2505() As String
        Get
            Return ResourceManager.GetString("str2505", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2506() As String
        Get
            Return ResourceManager.GetString("str2506", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2507() As String
        Get
            Return ResourceManager.GetString("str2507", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2508() As String
        Get
            Return ResourceManager.GetString("str2508", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2509() As String
        Get
            Return ResourceManager.GetString("str2509", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2510() As String
        Get
            Return ResourceManager.GetString("str2510", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2551() As String
        Get
            Return ResourceManager.GetString("str2551", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2552() As String
        Get
            Return ResourceManager.GetString("str2552", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2553() As String
        Get
            Return ResourceManager.GetString("str2553", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2554() As String
        Get
            Return ResourceManager.GetString("str2554", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2555() As String
        Get
            Return ResourceManager.GetString("str2555", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2556() As String
        Get
            Return ResourceManager.GetString("str2556", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2557() As String
        Get
            Return ResourceManager.GetString("str2557", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2558() As String
        Get
            Return ResourceManager.GetString("str2558", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2559() As String
        Get
            Return ResourceManager.GetString("str2559", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2560() As String
        Get
            Return ResourceManager.GetString("str2560", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2561() As String
        Get
            Return ResourceManager.GetString("str2561", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2562() As String
        Get
            Return ResourceManager.GetString("str2562", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2563() As String
        Get
            Return ResourceManager.GetString("str2563", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2564() As String
        Get
            Return ResourceManager.GetString("str2564", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2565() As String
        Get
            Return ResourceManager.GetString("str2565", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2566() As String
        Get
            Return ResourceManager.GetString("str2566", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2567() As String
        Get
            Return ResourceManager.GetString("str2567", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2568() As String
        Get
            Return ResourceManager.GetString("str2568", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2569() As String
        Get
            Return ResourceManager.GetString("str2569", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2570() As String
        Get
            Return ResourceManager.GetString("str2570", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2601() As String
        Get
            Return ResourceManager.GetString("str2601", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2602() As String
        Get
            Return ResourceManager.GetString("str2602", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2603() As String
        Get
            Return ResourceManager.GetString("str2603", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2604() As String
        Get
            Return ResourceManager.GetString("str2604", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2605() As String
        Get
            Return ResourceManager.GetString("str2605", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2606() As String
        Get
            Return ResourceManager.GetString("str2606", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2607() As String
        Get
            Return ResourceManager.GetString("str2607", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2608() As String
        Get
            Return ResourceManager.GetString("str2608", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2609() As String
        Get
            Return ResourceManager.GetString("str2609", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2611() As String
        Get
            Return ResourceManager.GetString("str2611", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2651() As String
        Get
            Return ResourceManager.GetString("str2651", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2652() As String
        Get
            Return ResourceManager.GetString("str2652", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2653() As String
        Get
            Return ResourceManager.GetString("str2653", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2654() As String
        Get
            Return ResourceManager.GetString("str2654", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2655() As String
        Get
            Return ResourceManager.GetString("str2655", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2656() As String
        Get
            Return ResourceManager.GetString("str2656", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2658() As String
        Get
            Return ResourceManager.GetString("str2658", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2659() As String
        Get
            Return ResourceManager.GetString("str2659", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2660() As String
        Get
            Return ResourceManager.GetString("str2660", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2661() As String
        Get
            Return ResourceManager.GetString("str2661", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2662() As String
        Get
            Return ResourceManager.GetString("str2662", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2663() As String
        Get
            Return ResourceManager.GetString("str2663", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2664() As String
        Get
            Return ResourceManager.GetString("str2664", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2665() As String
        Get
            Return ResourceManager.GetString("str2665", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2666() As String
        Get
            Return ResourceManager.GetString("str2666", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2667() As String
        Get
            Return ResourceManager.GetString("str2667", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2668() As String
        Get
            Return ResourceManager.GetString("str2668", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2669() As String
        Get
            Return ResourceManager.GetString("str2669", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2670() As String
        Get
            Return ResourceManager.GetString("str2670", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2701() As String
        Get
            Return ResourceManager.GetString("str2701", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2702() As String
        Get
            Return ResourceManager.GetString("str2702", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2703() As String
        Get
            Return ResourceManager.GetString("str2703", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2704() As String
        Get
            Return ResourceManager.GetString("str2704", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2705() As String
        Get
            Return ResourceManager.GetString("str2705", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2707() As String
        Get
            Return ResourceManager.GetString("str2707", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2708() As String
        Get
            Return ResourceManager.GetString("str2708", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2709() As String
        Get
            Return ResourceManager.GetString("str2709", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2710() As String
        Get
            Return ResourceManager.GetString("str2710", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2711() As String
        Get
            Return ResourceManager.GetString("str2711", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2751() As String
        Get
            Return ResourceManager.GetString("str2751", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2752() As String
        Get
            Return ResourceManager.GetString("str2752", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2753() As String
        Get
            Return ResourceManager.GetString("str2753", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2754() As String
        Get
            Return ResourceManager.GetString("str2754", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2755() As String
        Get
            Return ResourceManager.GetString("str2755", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2756() As String
        Get
            Return ResourceManager.GetString("str2756", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2801() As String
        Get
            Return ResourceManager.GetString("str2801", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2802() As String
        Get
            Return ResourceManager.GetString("str2802", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2803() As String
        Get
            Return ResourceManager.GetString("str2803", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2810() As String
        Get
            Return ResourceManager.GetString("str2810", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2811() As String
        Get
            Return ResourceManager.GetString("str2811", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2812() As String
        Get
            Return ResourceManager.GetString("str2812", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2813() As String
        Get
            Return ResourceManager.GetString("str2813", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2814() As String
        Get
            Return ResourceManager.GetString("str2814", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2815() As String
        Get
            Return ResourceManager.GetString("str2815", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2816() As String
        Get
            Return ResourceManager.GetString("str2816", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2817() As String
        Get
            Return ResourceManager.GetString("str2817", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2818() As String
        Get
            Return ResourceManager.GetString("str2818", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2819() As String
        Get
            Return ResourceManager.GetString("str2819", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2820() As String
        Get
            Return ResourceManager.GetString("str2820", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2821() As String
        Get
            Return ResourceManager.GetString("str2821", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2822() As String
        Get
            Return ResourceManager.GetString("str2822", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2823() As String
        Get
            Return ResourceManager.GetString("str2823", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2824() As String
        Get
            Return ResourceManager.GetString("str2824", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2830() As String
        Get
            Return ResourceManager.GetString("str2830", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2831() As String
        Get
            Return ResourceManager.GetString("str2831", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2832() As String
        Get
            Return ResourceManager.GetString("str2832", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2833() As String
        Get
            Return ResourceManager.GetString("str2833", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2834() As String
        Get
            Return ResourceManager.GetString("str2834", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2835() As String
        Get
            Return ResourceManager.GetString("str2835", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2836() As String
        Get
            Return ResourceManager.GetString("str2836", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2837() As String
        Get
            Return ResourceManager.GetString("str2837", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2838() As String
        Get
            Return ResourceManager.GetString("str2838", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2839() As String
        Get
            Return ResourceManager.GetString("str2839", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2840() As String
        Get
            Return ResourceManager.GetString("str2840", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2841() As String
        Get
            Return ResourceManager.GetString("str2841", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2843() As String
        Get
            Return ResourceManager.GetString("str2843", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2844() As String
        Get
            Return ResourceManager.GetString("str2844", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2845() As String
        Get
            Return ResourceManager.GetString("str2845", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2846() As String
        Get
            Return ResourceManager.GetString("str2846", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2847() As String
        Get
            Return ResourceManager.GetString("str2847", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2848() As String
        Get
            Return ResourceManager.GetString("str2848", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2849() As String
        Get
            Return ResourceManager.GetString("str2849", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2850() As String
        Get
            Return ResourceManager.GetString("str2850", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2851() As String
        Get
            Return ResourceManager.GetString("str2851", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2852() As String
        Get
            Return ResourceManager.GetString("str2852", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2853() As String
        Get
            Return ResourceManager.GetString("str2853", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2854() As String
        Get
            Return ResourceManager.GetString("str2854", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2855() As String
        Get
            Return ResourceManager.GetString("str2855", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2856() As String
        Get
            Return ResourceManager.GetString("str2856", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2857() As String
        Get
            Return ResourceManager.GetString("str2857", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2858() As String
        Get
            Return ResourceManager.GetString("str2858", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2859() As String
        Get
            Return ResourceManager.GetString("str2859", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2860() As String
        Get
            Return ResourceManager.GetString("str2860", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2861() As String
        Get
            Return ResourceManager.GetString("str2861", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2862() As String
        Get
            Return ResourceManager.GetString("str2862", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2863() As String
        Get
            Return ResourceManager.GetString("str2863", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2870() As String
        Get
            Return ResourceManager.GetString("str2870", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2871() As String
        Get
            Return ResourceManager.GetString("str2871", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2872() As String
        Get
            Return ResourceManager.GetString("str2872", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2873() As String
        Get
            Return ResourceManager.GetString("str2873", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2874() As String
        Get
            Return ResourceManager.GetString("str2874", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2878() As String
        Get
            Return ResourceManager.GetString("str2878", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2880() As String
        Get
            Return ResourceManager.GetString("str2880", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2881() As String
        Get
            Return ResourceManager.GetString("str2881", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2882() As String
        Get
            Return ResourceManager.GetString("str2882", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2883() As String
        Get
            Return ResourceManager.GetString("str2883", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2884() As String
        Get
            Return ResourceManager.GetString("str2884", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2885() As String
        Get
            Return ResourceManager.GetString("str2885", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2886() As String
        Get
            Return ResourceManager.GetString("str2886", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2887() As String
        Get
            Return ResourceManager.GetString("str2887", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2888() As String
        Get
            Return ResourceManager.GetString("str2888", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2889() As String
        Get
            Return ResourceManager.GetString("str2889", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2890() As String
        Get
            Return ResourceManager.GetString("str2890", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2900() As String
        Get
            Return ResourceManager.GetString("str2900", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2901() As String
        Get
            Return ResourceManager.GetString("str2901", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2902() As String
        Get
            Return ResourceManager.GetString("str2902", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2903() As String
        Get
            Return ResourceManager.GetString("str2903", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2904() As String
        Get
            Return ResourceManager.GetString("str2904", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2905() As String
        Get
            Return ResourceManager.GetString("str2905", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2910() As String
        Get
            Return ResourceManager.GetString("str2910", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2950() As String
        Get
            Return ResourceManager.GetString("str2950", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2951() As String
        Get
            Return ResourceManager.GetString("str2951", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2952() As String
        Get
            Return ResourceManager.GetString("str2952", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2953() As String
        Get
            Return ResourceManager.GetString("str2953", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2954() As String
        Get
            Return ResourceManager.GetString("str2954", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2955() As String
        Get
            Return ResourceManager.GetString("str2955", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2956() As String
        Get
            Return ResourceManager.GetString("str2956", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2957() As String
        Get
            Return ResourceManager.GetString("str2957", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2958() As String
        Get
            Return ResourceManager.GetString("str2958", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2959() As String
        Get
            Return ResourceManager.GetString("str2959", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2960() As String
        Get
            Return ResourceManager.GetString("str2960", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2961() As String
        Get
            Return ResourceManager.GetString("str2961", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2962() As String
        Get
            Return ResourceManager.GetString("str2962", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2965() As String
        Get
            Return ResourceManager.GetString("str2965", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2970() As String
        Get
            Return ResourceManager.GetString("str2970", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2971() As String
        Get
            Return ResourceManager.GetString("str2971", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str2972() As String
        Get
            Return ResourceManager.GetString("str2972", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3000() As String
        Get
            Return ResourceManager.GetString("str3000", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3001() As String
        Get
            Return ResourceManager.GetString("str3001", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3010() As String
        Get
            Return ResourceManager.GetString("str3010", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3011() As String
        Get
            Return ResourceManager.GetString("str3011", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3012() As String
        Get
            Return ResourceManager.GetString("str3012", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3013() As String
        Get
            Return ResourceManager.GetString("str3013", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3014() As String
        Get
            Return ResourceManager.GetString("str3014", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3015() As String
        Get
            Return ResourceManager.GetString("str3015", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3016() As String
        Get
            Return ResourceManager.GetString("str3016", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3017() As String
        Get
            Return ResourceManager.GetString("str3017", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3018() As String
        Get
            Return ResourceManager.GetString("str3018", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3019() As String
        Get
            Return ResourceManager.GetString("str3019", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3020() As String
        Get
            Return ResourceManager.GetString("str3020", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3021() As String
        Get
            Return ResourceManager.GetString("str3021", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3022() As String
        Get
            Return ResourceManager.GetString("str3022", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3023() As String
        Get
            Return ResourceManager.GetString("str3023", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3024() As String
        Get
            Return ResourceManager.GetString("str3024", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3025() As String
        Get
            Return ResourceManager.GetString("str3025", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3026() As String
        Get
            Return ResourceManager.GetString("str3026", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3027() As String
        Get
            Return ResourceManager.GetString("str3027", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3028() As String
        Get
            Return ResourceManager.GetString("str3028", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3029() As String
        Get
            Return ResourceManager.GetString("str3029", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3030() As String
        Get
            Return ResourceManager.GetString("str3030", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3031() As String
        Get
            Return ResourceManager.GetString("str3031", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3032() As String
        Get
            Return ResourceManager.GetString("str3032", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3033() As String
        Get
            Return ResourceManager.GetString("str3033", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3034() As String
        Get
            Return ResourceManager.GetString("str3034", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3035() As String
        Get
            Return ResourceManager.GetString("str3035", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3036() As String
        Get
            Return ResourceManager.GetString("str3036", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3037() As String
        Get
            Return ResourceManager.GetString("str3037", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3038() As String
        Get
            Return ResourceManager.GetString("str3038", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3039() As String
        Get
            Return ResourceManager.GetString("str3039", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3040() As String
        Get
            Return ResourceManager.GetString("str3040", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3041() As String
        Get
            Return ResourceManager.GetString("str3041", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3042() As String
        Get
            Return ResourceManager.GetString("str3042", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3043() As String
        Get
            Return ResourceManager.GetString("str3043", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3044() As String
        Get
            Return ResourceManager.GetString("str3044", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3045() As String
        Get
            Return ResourceManager.GetString("str3045", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3046() As String
        Get
            Return ResourceManager.GetString("str3046", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3047() As String
        Get
            Return ResourceManager.GetString("str3047", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3048() As String
        Get
            Return ResourceManager.GetString("str3048", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3049() As String
        Get
            Return ResourceManager.GetString("str3049", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3050() As String
        Get
            Return ResourceManager.GetString("str3050", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3051() As String
        Get
            Return ResourceManager.GetString("str3051", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3052() As String
        Get
            Return ResourceManager.GetString("str3052", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3053() As String
        Get
            Return ResourceManager.GetString("str3053", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3054() As String
        Get
            Return ResourceManager.GetString("str3054", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3055() As String
        Get
            Return ResourceManager.GetString("str3055", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3056() As String
        Get
            Return ResourceManager.GetString("str3056", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3057() As String
        Get
            Return ResourceManager.GetString("str3057", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3058() As String
        Get
            Return ResourceManager.GetString("str3058", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3059() As String
        Get
            Return ResourceManager.GetString("str3059", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3060() As String
        Get
            Return ResourceManager.GetString("str3060", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3061() As String
        Get
            Return ResourceManager.GetString("str3061", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3062() As String
        Get
            Return ResourceManager.GetString("str3062", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3063() As String
        Get
            Return ResourceManager.GetString("str3063", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3064() As String
        Get
            Return ResourceManager.GetString("str3064", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3065() As String
        Get
            Return ResourceManager.GetString("str3065", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3066() As String
        Get
            Return ResourceManager.GetString("str3066", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3067() As String
        Get
            Return ResourceManager.GetString("str3067", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3068() As String
        Get
            Return ResourceManager.GetString("str3068", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3069() As String
        Get
            Return ResourceManager.GetString("str3069", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3070() As String
        Get
            Return ResourceManager.GetString("str3070", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3071() As String
        Get
            Return ResourceManager.GetString("str3071", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3072() As String
        Get
            Return ResourceManager.GetString("str3072", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3073() As String
        Get
            Return ResourceManager.GetString("str3073", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3074() As String
        Get
            Return ResourceManager.GetString("str3074", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3075() As String
        Get
            Return ResourceManager.GetString("str3075", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3076() As String
        Get
            Return ResourceManager.GetString("str3076", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3077() As String
        Get
            Return ResourceManager.GetString("str3077", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3078() As String
        Get
            Return ResourceManager.GetString("str3078", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3079() As String
        Get
            Return ResourceManager.GetString("str3079", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3080() As String
        Get
            Return ResourceManager.GetString("str3080", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3081() As String
        Get
            Return ResourceManager.GetString("str3081", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3082() As String
        Get
            Return ResourceManager.GetString("str3082", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3083() As String
        Get
            Return ResourceManager.GetString("str3083", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3084() As String
        Get
            Return ResourceManager.GetString("str3084", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3100() As String
        Get
            Return ResourceManager.GetString("str3100", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3101() As String
        Get
            Return ResourceManager.GetString("str3101", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3102() As String
        Get
            Return ResourceManager.GetString("str3102", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3103() As String
        Get
            Return ResourceManager.GetString("str3103", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str3104() As String
        Get
            Return ResourceManager.GetString("str3104", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4001() As String
        Get
            Return ResourceManager.GetString("str4001", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4002() As String
        Get
            Return ResourceManager.GetString("str4002", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4003() As String
        Get
            Return ResourceManager.GetString("str4003", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4004() As String
        Get
            Return ResourceManager.GetString("str4004", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4005() As String
        Get
            Return ResourceManager.GetString("str4005", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4006() As String
        Get
            Return ResourceManager.GetString("str4006", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4007() As String
        Get
            Return ResourceManager.GetString("str4007", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4008() As String
        Get
            Return ResourceManager.GetString("str4008", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4009() As String
        Get
            Return ResourceManager.GetString("str4009", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4010() As String
        Get
            Return ResourceManager.GetString("str4010", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4011() As String
        Get
            Return ResourceManager.GetString("str4011", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4013() As String
        Get
            Return ResourceManager.GetString("str4013", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4014() As String
        Get
            Return ResourceManager.GetString("str4014", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4015() As String
        Get
            Return ResourceManager.GetString("str4015", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4016() As String
        Get
            Return ResourceManager.GetString("str4016", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4017() As String
        Get
            Return ResourceManager.GetString("str4017", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4018() As String
        Get
            Return ResourceManager.GetString("str4018", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4019() As String
        Get
            Return ResourceManager.GetString("str4019", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4020() As String
        Get
            Return ResourceManager.GetString("str4020", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4021() As String
        Get
            Return ResourceManager.GetString("str4021", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4022() As String
        Get
            Return ResourceManager.GetString("str4022", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str4023() As String
        Get
            Return ResourceManager.GetString("str4023", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str501() As String
        Get
            Return ResourceManager.GetString("str501", resourceCulture)
        End Get
    End Property
    
    Friend Shared ReadOnly Property str502() As String
        Get
            Return ResourceManager.GetString("str502", resourceCulture)
        End Get
    End Property
    
End Class
