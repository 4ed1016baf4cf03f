Option Strict On
Option Explicit On

Imports System

Namespace My.Resources
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class AboutDialog
        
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
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("AboutDialog", GetType(AboutDialog).Assembly)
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
        '''  Looks up a localized string similar to About Picture Dude.
        '''</summary>
        Friend Shared ReadOnly Property AboutPictureDude() As String
            Get
                Return ResourceManager.GetString("AboutPictureDude", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to An error occurred while attempting to launch your browser to page {0}.
        '''</summary>
        Friend Shared ReadOnly Property BrowserError() As String
            Get
                Return ResourceManager.GetString("BrowserError", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to the purchase page URL.
        '''</summary>
        Friend Shared ReadOnly Property BuyURL() As String
            Get
                Return ResourceManager.GetString("BuyURL", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to the copyright notice.
        '''</summary>
        Friend Shared ReadOnly Property CopyrightInfo() As String
            Get
                Return ResourceManager.GetString("CopyrightInfo", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Free edition.
        '''</summary>
        Friend Shared ReadOnly Property FreeEdition() As String
            Get
                Return ResourceManager.GetString("FreeEdition", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to LicenseKey.
        '''</summary>
        Friend Shared ReadOnly Property LicenseKey() As String
            Get
                Return ResourceManager.GetString("LicenseKey", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Picture Dude v1.2.6.{0}.
        '''</summary>
        Friend Shared ReadOnly Property PictureDudeVersion() As String
            Get
                Return ResourceManager.GetString("PictureDudeVersion", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Plus edition.
        '''</summary>
        Friend Shared ReadOnly Property PlusEdition() As String
            Get
                Return ResourceManager.GetString("PlusEdition", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
