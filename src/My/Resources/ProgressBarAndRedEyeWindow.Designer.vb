Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class ProgressBar

        Private Shared resourceMan As Global.System.Resources.ResourceManager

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
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(Resources2.ResourceStrings.GetString(7278), GetType(ProgressBar).Assembly)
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
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property ConnectingLicServer() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7332), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ConvertPageXofY() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7374), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property CorruptFile() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7408), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ExtractPageXofY() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7434), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FatalLicError() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7468), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property FileConverted() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7498), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicIsLocked() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7528), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicIsValidInstalled() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7554), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicNotValid() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7596), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property LicServerConnectionFailed() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7622), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ManualActivationButton() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7676), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ManualActivationInfo() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7724), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ManualActivationURL() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7768), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property MergePageXofY() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7810), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property OpenLicFileButton() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7840), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PageInclusion() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7878), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrepareFiles() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7908), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property PrepareFileToConvert() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7936), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReactivationLimitReached() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(7980), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RearrangePageXofY() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8032), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property ReceivingLic() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8070), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property RequestLic() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8098), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property SplitPageXofY() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8122), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UnlicensedWatermark() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8152), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadComplete() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8194), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadStart() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8226), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property UploadXofY() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8252), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Waiting() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8276), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property YourActivationID() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8294), resourceCulture)
            End Get
        End Property
    End Class

    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()> _
    Friend Class RedEyeWindow

        Private Shared resourceMan As Global.System.Resources.ResourceManager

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
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager(Resources2.ResourceStrings.GetString(8330), GetType(RedEyeWindow).Assembly)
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
            Set(value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend Shared ReadOnly Property InfoText() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8386), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Label_EyeSize() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8406), resourceCulture)
            End Get
        End Property

        Friend Shared ReadOnly Property Title() As String
            Get
                Return ResourceManager.GetString(Resources2.ResourceStrings.GetString(8436), resourceCulture)
            End Get
        End Property
    End Class
End Namespace
