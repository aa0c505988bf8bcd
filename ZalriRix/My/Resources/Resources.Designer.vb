Option Strict On
Option Explicit On

Imports System

Namespace My
    
    '''<summary>
    '''  A strongly-typed resource class, for looking up localized strings, etc.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class Resources
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
            MyBase.New()
        End Sub
        
        '''<summary>
        '''  Returns the cached ResourceManager instance used by this class.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("ZalriRix.Resources", GetType(Resources).Assembly)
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
        '''  Looks up a localized string similar to Attached Attachment: .....
        '''</summary>
        Friend Shared ReadOnly Property AttachedAttachment() As String
            Get
                Return ResourceManager.GetString("AttachedAttachment", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Attached Screenshot: .......
        '''</summary>
        Friend Shared ReadOnly Property AttachedScreenshot() As String
            Get
                Return ResourceManager.GetString("AttachedScreenshot", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Attachment.
        '''</summary>
        Friend Shared ReadOnly Property AttachmentButton() As String
            Get
                Return ResourceManager.GetString("AttachmentButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Attach Screenshot.
        '''</summary>
        Friend Shared ReadOnly Property AttachmentButtonHover() As String
            Get
                Return ResourceManager.GetString("AttachmentButtonHover", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The total size of the selected files is bigger than the allowed.....
        '''</summary>
        Friend Shared ReadOnly Property BigFileSize() As String
            Get
                Return ResourceManager.GetString("BigFileSize", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Selected Files Too Big.
        '''</summary>
        Friend Shared ReadOnly Property BigFileSizeTitle() As String
            Get
                Return ResourceManager.GetString("BigFileSizeTitle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Attached both files. The screenshot will be saved as .
        '''</summary>
        Friend Shared ReadOnly Property BothAttachedBegin() As String
            Get
                Return ResourceManager.GetString("BothAttachedBegin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to . After submitting, both files will be instantly deleted and will .
        '''</summary>
        Friend Shared ReadOnly Property BothAttachedEnd() As String
            Get
                Return ResourceManager.GetString("BothAttachedEnd", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The support email is not correctly specified in the config file.  .
        '''</summary>
        Friend Shared ReadOnly Property ContactNotFoundBegin() As String
            Get
                Return ResourceManager.GetString("ContactNotFoundBegin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Contact the system administrator.
        '''</summary>
        Friend Shared ReadOnly Property ContactNotFoundEnd() As String
            Get
                Return ResourceManager.GetString("ContactNotFoundEnd", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up the localized copyright notice.
        '''</summary>
        Friend Shared ReadOnly Property Copyright() As String
            Get
                Return ResourceManager.GetString("Copyright", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Critical.
        '''</summary>
        Friend Shared ReadOnly Property CriticalPriority() As String
            Get
                Return ResourceManager.GetString("CriticalPriority", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Description.
        '''</summary>
        Friend Shared ReadOnly Property Description() As String
            Get
                Return ResourceManager.GetString("Description", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Email.
        '''</summary>
        Friend Shared ReadOnly Property Email() As String
            Get
                Return ResourceManager.GetString("Email", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Email copied to Clipboard.
        '''</summary>
        Friend Shared ReadOnly Property EmailCopied() As String
            Get
                Return ResourceManager.GetString("EmailCopied", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Description is mandatory..
        '''</summary>
        Friend Shared ReadOnly Property FieldDescription() As String
            Get
                Return ResourceManager.GetString("FieldDescription", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Email is mandatory and must have the following format: email@domain.com..
        '''</summary>
        Friend Shared ReadOnly Property FieldEmail() As String
            Get
                Return ResourceManager.GetString("FieldEmail", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Name field is mandatory..
        '''</summary>
        Friend Shared ReadOnly Property FieldName() As String
            Get
                Return ResourceManager.GetString("FieldName", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Phone field is mandatory..
        '''</summary>
        Friend Shared ReadOnly Property FieldPhone() As String
            Get
                Return ResourceManager.GetString("FieldPhone", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Priority is mandatory..
        '''</summary>
        Friend Shared ReadOnly Property FieldPriority() As String
            Get
                Return ResourceManager.GetString("FieldPriority", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Subject field is mandatory..
        '''</summary>
        Friend Shared ReadOnly Property FieldSubject() As String
            Get
                Return ResourceManager.GetString("FieldSubject", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to High.
        '''</summary>
        Friend Shared ReadOnly Property HighPriority() As String
            Get
                Return ResourceManager.GetString("HighPriority", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Medium.
        '''</summary>
        Friend Shared ReadOnly Property MediumPriority() As String
            Get
                Return ResourceManager.GetString("MediumPriority", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Name.
        '''</summary>
        Friend Shared ReadOnly Property Name() As String
            Get
                Return ResourceManager.GetString("Name", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Phone.
        '''</summary>
        Friend Shared ReadOnly Property Phone() As String
            Get
                Return ResourceManager.GetString("Phone", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Priority.
        '''</summary>
        Friend Shared ReadOnly Property Priority() As String
            Get
                Return ResourceManager.GetString("Priority", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Screenshot.
        '''</summary>
        Friend Shared ReadOnly Property ScreenshotButton() As String
            Get
                Return ResourceManager.GetString("ScreenshotButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Take a Screenshot.
        '''</summary>
        Friend Shared ReadOnly Property ScreenshotButtonHover() As String
            Get
                Return ResourceManager.GetString("ScreenshotButtonHover", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Subject.
        '''</summary>
        Friend Shared ReadOnly Property Subject() As String
            Get
                Return ResourceManager.GetString("Subject", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Submit.
        '''</summary>
        Friend Shared ReadOnly Property SubmitButton() As String
            Get
                Return ResourceManager.GetString("SubmitButton", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Send Report.
        '''</summary>
        Friend Shared ReadOnly Property SubmitButtonHover() As String
            Get
                Return ResourceManager.GetString("SubmitButtonHover", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to The report submission failed. Save before your work is lost and contact us directly via the support email.
        '''</summary>
        Friend Shared ReadOnly Property TicketSubmitFail() As String
            Get
                Return ResourceManager.GetString("TicketSubmitFail", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Submitting the report might take longer than usual. Please wait..
        '''</summary>
        Friend Shared ReadOnly Property TicketSubmitPending() As String
            Get
                Return ResourceManager.GetString("TicketSubmitPending", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to Your report has been submitted and will be .
        '''</summary>
        Friend Shared ReadOnly Property TicketSubmittedBegin() As String
            Get
                Return ResourceManager.GetString("TicketSubmittedBegin", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to . Copy your email address to be able to obtain further details if needed by copying and saving your email address..
        '''</summary>
        Friend Shared ReadOnly Property TicketSubmittedEnd() As String
            Get
                Return ResourceManager.GetString("TicketSubmittedEnd", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to analized and the results will be sent to the address provided below..
        '''</summary>
        Friend Shared ReadOnly Property TicketSubmittedMiddle() As String
            Get
                Return ResourceManager.GetString("TicketSubmittedMiddle", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Looks up a localized string similar to You must complete the required fields. The fields marked with red border need attention..
        '''</summary>
        Friend Shared ReadOnly Property VerifyFields() As String
            Get
                Return ResourceManager.GetString("VerifyFields", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
