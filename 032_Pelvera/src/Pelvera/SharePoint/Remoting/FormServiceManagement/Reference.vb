' Declares completion delegates for the form services proxy's asynchronous calls, and the enums
' its messages carry. Each completion delegate pairs with an event arguments type named after the
' same operation. Each enum is bound by XmlType to the InfoPath forms services XML namespace, so
' XmlSerializer reads and writes its members as their names within that namespace.
Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace Pelvera.SharePoint.Remoting.FormServiceManagement
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub DesignCheckFormTemplateCompletedEventHandler(ByVal sender As Object, ByVal e As DesignCheckFormTemplateCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub SetSchemaChangesForListCompletedEventHandler(ByVal sender As Object, ByVal e As SetSchemaChangesForListCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub SetFormsForListItemCompletedEventHandler(ByVal sender As Object, ByVal e As SetFormsForListItemCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub BrowserEnableUserFormTemplateCompletedEventHandler(ByVal sender As Object, ByVal e As BrowserEnableUserFormTemplateCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub GetUserCodeDeploymentDependenciesCompletedEventHandler(ByVal sender As Object, ByVal e As GetUserCodeDeploymentDependenciesCompletedEventArgs)
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.6.1590.0")>  _
    Public Delegate Sub GetListFormLocationCompletedEventHandler(ByVal sender As Object, ByVal e As GetListFormLocationCompletedEventArgs)
    
    ''' <summary>
    ''' XmlSerializer writes enum values by member name, not by the numbers given here. Renaming a
    ''' member therefore changes what is sent and which incoming values parse, and an unknown name
    ''' in a response makes deserialization fail.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>  _
    Public Enum Category
        ''' <summary>
        ''' Explicit numbers fix the in-memory values only; they do not appear on the wire.
        ''' </summary>
        BrowserOptimization = 0
        BrowserCompatibility = 1
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>  _
    Public Enum Feature
        ''' <summary>
        ''' An unset Feature field defaults to GenericXsf, the member at 0.
        ''' </summary>
        GenericXsf = 0
        XsfSchema = 1
        GenericXsl = 2
        GenericXPath = 3
        TemplateXml = 4
        Layout = 5
        Controls = 6
        BusinessLogic = 7
        Calculations = 8
        Validation = 9
        DigitalSignatures = 10
        DataAdapters = 11
        Submit = 12
        Views = 13
        Rules = 14
        ConditionalFormatting = 15
        VersionUpgrade = 16
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>  _
    Public Enum MessageType
        ''' <summary>
        ''' Bracketed because Error is a Visual Basic keyword; the brackets are not part of the
        ''' name, so it still serializes as Error.
        ''' </summary>
        [Error] = 0
        Information = 1
        Warning = 2
    End Enum
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.6.1590.0"),  _
     System.SerializableAttribute(),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://schemas.microsoft.com/office/infopath/2007/formsServices")>  _
    Public Enum UserSolutionActivationStatus
        ''' <summary>
        ''' As the member at 0, ActivationAllowed is what an uninitialized field of this type holds.
        ''' </summary>
        ActivationAllowed = 0
        ActivationDenied = 1
        UserCodeServiceNotAvailable = 2
        ServiceQuotaExceeded = 3
        InsufficientUserPermissions = 4
    End Enum
    
End Namespace
