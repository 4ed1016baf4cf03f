Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Class Globals

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("Globals", GetType(Globals).Assembly)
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

        Friend Shared ReadOnly Property ApplyButton() As String
            Get
                Return ResourceManager.GetString("ApplyButton", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CancelButton() As String
            Get
                Return ResourceManager.GetString("CancelButton", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CloseButton() As String
            Get
                Return ResourceManager.GetString("CloseButton", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CropButton() As String
            Get
                Return ResourceManager.GetString("CropButton", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Ctrl() As String
            Get
                Return ResourceManager.GetString("Ctrl", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ErrorImageLoading() As String
            Get
                Return ResourceManager.GetString("ErrorImageLoading", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property KeyNotValid() As String
            Get
                Return ResourceManager.GetString("KeyNotValid", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Label_CropImage() As String
            Get
                Return ResourceManager.GetString("Label_CropImage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MaximizeButton() As String
            Get
                Return ResourceManager.GetString("MaximizeButton", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_AboutImageUploader() As String
            Get
                Return ResourceManager.GetString("Menu_AboutImageUploader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_BuyImageUploader() As String
            Get
                Return ResourceManager.GetString("Menu_BuyImageUploader", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Edit() As String
            Get
                Return ResourceManager.GetString("Menu_Edit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_EnterLicenseKey() As String
            Get
                Return ResourceManager.GetString("Menu_EnterLicenseKey", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_File() As String
            Get
                Return ResourceManager.GetString("Menu_File", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Help() As String
            Get
                Return ResourceManager.GetString("Menu_Help", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_OpenFolders() As String
            Get
                Return ResourceManager.GetString("Menu_OpenFolders", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_OpenImages() As String
            Get
                Return ResourceManager.GetString("Menu_OpenImages", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Quit() As String
            Get
                Return ResourceManager.GetString("Menu_Quit", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_RemoveAllImages() As String
            Get
                Return ResourceManager.GetString("Menu_RemoveAllImages", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Rotate() As String
            Get
                Return ResourceManager.GetString("Menu_Rotate", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Updates() As String
            Get
                Return ResourceManager.GetString("Menu_Updates", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Upgrade() As String
            Get
                Return ResourceManager.GetString("Menu_Upgrade", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_UplaodFacebook() As String
            Get
                Return ResourceManager.GetString("Menu_UplaodFacebook", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Upload() As String
            Get
                Return ResourceManager.GetString("Menu_Upload", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Menu_Watermark() As String
            Get
                Return ResourceManager.GetString("Menu_Watermark", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MinimizeButton() As String
            Get
                Return ResourceManager.GetString("MinimizeButton", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property NoImagesLoaded() As String
            Get
                Return ResourceManager.GetString("NoImagesLoaded", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OkeyButton() As String
            Get
                Return ResourceManager.GetString("OkeyButton", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SelectFilesToConvert() As String
            Get
                Return ResourceManager.GetString("SelectFilesToConvert", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SupportedFileFormats() As String
            Get
                Return ResourceManager.GetString("SupportedFileFormats", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UndoButton() As String
            Get
                Return ResourceManager.GetString("UndoButton", resourceCulture)
            End Get
        End Property
    End Class

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Class ImageButtons

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ImageButtons", GetType(ImageButtons).Assembly)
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

        Friend Shared ReadOnly Property Brightness() As String
            Get
                Return ResourceManager.GetString("Brightness", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Crop() As String
            Get
                Return ResourceManager.GetString("Crop", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CropInfo() As String
            Get
                Return ResourceManager.GetString("CropInfo", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property EditSubtitle() As String
            Get
                Return ResourceManager.GetString("EditSubtitle", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Effects() As String
            Get
                Return ResourceManager.GetString("Effects", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RedEye() As String
            Get
                Return ResourceManager.GetString("RedEye", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Remove() As String
            Get
                Return ResourceManager.GetString("Remove", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RotateImage() As String
            Get
                Return ResourceManager.GetString("RotateImage", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Watermark() As String
            Get
                Return ResourceManager.GetString("Watermark", resourceCulture)
            End Get
        End Property
    End Class

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute()> _
    Friend Class LicenseWindows

        Private Shared resourceMan As Global.System.Resources.ResourceManager

        Private Shared resourceCulture As Global.System.Globalization.CultureInfo

        Friend Sub New()
            MyBase.New()
        End Sub

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("LicenseWindows", GetType(LicenseWindows).Assembly)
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

        Friend Shared ReadOnly Property Button_CloseThisWindow() As String
            Get
                Return ResourceManager.GetString("Button_CloseThisWindow", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Button_Purchase1() As String
            Get
                Return ResourceManager.GetString("Button_Purchase1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Button_Purchase2() As String
            Get
                Return ResourceManager.GetString("Button_Purchase2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Button_Register() As String
            Get
                Return ResourceManager.GetString("Button_Register", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicInfoText1() As String
            Get
                Return ResourceManager.GetString("LicInfoText1", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicInfoText2() As String
            Get
                Return ResourceManager.GetString("LicInfoText2", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicKey() As String
            Get
                Return ResourceManager.GetString("LicKey", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Title_EnterLicenseKey() As String
            Get
                Return ResourceManager.GetString("Title_EnterLicenseKey", resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Title_PlusFeature() As String
            Get
                Return ResourceManager.GetString("Title_PlusFeature", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
