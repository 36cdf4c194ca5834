' Defines three serializable data contracts for cached XML entries, rules and templates, plus a
' client proxy whose every operation passes its arguments unchanged to the remote service channel
' and returns the reply. Each contract keeps its values in private backing fields and exposes them
' through data-member properties whose setters raise PropertyChanged only when the stored value
' changes. The proxy's operations take and return these contract types, so the contract names and
' namespaces must match the service's for replies to deserialize into them. Members the service
' sends that no property here declares are kept in ExtensionData, so they survive being sent back.
Option Strict Off
Option Explicit On

Imports JALREVIA.ALServer
Imports System.Runtime.Serialization

Namespace ALServer

''' <summary>
''' Contract for one cached XML entry, returned singly by CacheGetXML, as an array by CacheGetXMLs,
''' and sent back through CacheSaveXML. The Name and Namespace in the DataContract attribute, not
''' the class name, decide which incoming element binds here, so renaming the class is harmless but
''' changing either attribute value breaks deserialization of service replies.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"), _
Serializable(), _
DataContract(Name:="CacheXML", [Namespace]:="http://schemas.datacontract.org/2004/07/JALREVIA.WCF")> _
Public Class CacheXML
  Inherits Object
  Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

  ''' <summary>
  ''' Excluded from binary serialization under the Serializable attribute, so unknown members it
  ''' holds are kept only through data contract round trips, not through binary copies of the
  ''' object.
  ''' </summary>
  <System.NonSerializedAttribute()> _
  Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

  ''' <summary>
  ''' OptionalField lets binary deserialization succeed when a stream written without this field
  ''' lacks it, leaving the field at its default (Nothing for strings, False, 0, or the minimum
  ''' Date).
  ''' </summary>
  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private ContentField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private CreateDateField As Date

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private DataNameField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private IsEmptyField As Boolean

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private MIDField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private ModDateField As Date

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private ParamField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private RuleNameField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private WebSiteIDField As String

  ''' <summary>
  ''' Filled by the data contract serializer with members it found in an incoming message but could
  ''' not map to a property; writing the same object back out re-emits them, so keep this instance
  ''' when echoing an entry to the service.
  ''' </summary>
  Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
    Get
      Return Me.extensionDataField
    End Get
    Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
      Me.extensionDataField = value
    End Set
  End Property

  ''' <summary>
  ''' Each string setter below uses the same pattern: it compares by reference, not by value, then
  ''' stores and notifies.
  ''' </summary>
  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property Content() As String
    Get
      Return Me.ContentField
    End Get
    Set(ByVal value As String)
      ' Reference comparison means assigning a different string instance with the same characters,
      ' such as a freshly read copy of "abc" over an existing "abc", still raises PropertyChanged;
      ' only the same instance, or Nothing over Nothing, is skipped.
      If (Object.ReferenceEquals(Me.ContentField, value) <> True) Then
        Me.ContentField = value
        Me.RaisePropertyChanged("Content")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property CreateDate() As Date
    Get
      Return Me.CreateDateField
    End Get
    Set(ByVal value As Date)
      ' Value types compare with Equals, so a Date with the same Ticks as the current one raises
      ' no event; Date.Equals compares only Ticks, so two values that differ only in Kind also
      ' count as equal and the new Kind is not stored.
      If (Me.CreateDateField.Equals(value) <> True) Then
        Me.CreateDateField = value
        Me.RaisePropertyChanged("CreateDate")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property DataName() As String
    Get
      Return Me.DataNameField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.DataNameField, value) <> True) Then
        Me.DataNameField = value
        Me.RaisePropertyChanged("DataName")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property IsEmpty() As Boolean
    Get
      Return Me.IsEmptyField
    End Get
    Set(ByVal value As Boolean)
      ' Boolean and Integer setters follow this value comparison too, so reassigning the current
      ' value is silent.
      If (Me.IsEmptyField.Equals(value) <> True) Then
        Me.IsEmptyField = value
        Me.RaisePropertyChanged("IsEmpty")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property MID() As String
    Get
      Return Me.MIDField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.MIDField, value) <> True) Then
        Me.MIDField = value
        Me.RaisePropertyChanged("MID")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property ModDate() As Date
    Get
      Return Me.ModDateField
    End Get
    Set(ByVal value As Date)
      If (Me.ModDateField.Equals(value) <> True) Then
        Me.ModDateField = value
        Me.RaisePropertyChanged("ModDate")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property Param() As String
    Get
      Return Me.ParamField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.ParamField, value) <> True) Then
        Me.ParamField = value
        Me.RaisePropertyChanged("Param")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property RuleName() As String
    Get
      Return Me.RuleNameField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.RuleNameField, value) <> True) Then
        Me.RuleNameField = value
        Me.RaisePropertyChanged("RuleName")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property WebSiteID() As String
    Get
      Return Me.WebSiteIDField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.WebSiteIDField, value) <> True) Then
        Me.WebSiteIDField = value
        Me.RaisePropertyChanged("WebSiteID")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Raised synchronously on the setter's thread after the field is updated, so handlers reading
  ''' the property already see the new value.
  ''' </summary>
  Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

  ''' <summary>
  ''' Shared by every setter in this class; Protected so a derived class can notify for its own
  ''' properties. RaiseEvent does nothing when no handler is attached.
  ''' </summary>
  Protected Sub RaisePropertyChanged(ByVal propertyName As String)
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
  End Sub
End Class

''' <summary>
''' Contract for one rule, read through RuleGetXml and RuleGetXmls and written through RuleSaveXML;
''' it follows the same field, setter and notification pattern as CacheXML, with IsWebRule,
''' RotateTimes and Url in place of the entry's key fields.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"), _
Serializable(), _
DataContract(Name:="CacheRule", [Namespace]:="http://schemas.datacontract.org/2004/07/JALREVIA.WCF")> _
Public Class CacheRule
  Inherits Object
  Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

  ''' <summary>
  ''' Holds unmatched incoming members for round trips, and like the other contracts is skipped by
  ''' binary serialization.
  ''' </summary>
  <System.NonSerializedAttribute()> _
  Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private ContentField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private CreateDateField As Date

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private IsEmptyField As Boolean

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private IsWebRuleField As Boolean

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private ModDateField As Date

  ''' <summary>
  ''' An Integer that defaults to 0 when a binary stream omits it; its setter uses value Equals, so
  ''' setting 0 on a fresh object raises no event.
  ''' </summary>
  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private RotateTimesField As Integer

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private RuleNameField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private UrlField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private WebSiteIDField As String

  Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
    Get
      Return Me.extensionDataField
    End Get
    Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
      Me.extensionDataField = value
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property Content() As String
    Get
      Return Me.ContentField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.ContentField, value) <> True) Then
        Me.ContentField = value
        Me.RaisePropertyChanged("Content")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property CreateDate() As Date
    Get
      Return Me.CreateDateField
    End Get
    Set(ByVal value As Date)
      If (Me.CreateDateField.Equals(value) <> True) Then
        Me.CreateDateField = value
        Me.RaisePropertyChanged("CreateDate")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property IsEmpty() As Boolean
    Get
      Return Me.IsEmptyField
    End Get
    Set(ByVal value As Boolean)
      If (Me.IsEmptyField.Equals(value) <> True) Then
        Me.IsEmptyField = value
        Me.RaisePropertyChanged("IsEmpty")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property IsWebRule() As Boolean
    Get
      Return Me.IsWebRuleField
    End Get
    Set(ByVal value As Boolean)
      If (Me.IsWebRuleField.Equals(value) <> True) Then
        Me.IsWebRuleField = value
        Me.RaisePropertyChanged("IsWebRule")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property ModDate() As Date
    Get
      Return Me.ModDateField
    End Get
    Set(ByVal value As Date)
      If (Me.ModDateField.Equals(value) <> True) Then
        Me.ModDateField = value
        Me.RaisePropertyChanged("ModDate")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property RotateTimes() As Integer
    Get
      Return Me.RotateTimesField
    End Get
    Set(ByVal value As Integer)
      ' Integer Equals compares numerically, so storing 5 over 5 is silent while 5 over 6 notifies
      ' once with "RotateTimes".
      If (Me.RotateTimesField.Equals(value) <> True) Then
        Me.RotateTimesField = value
        Me.RaisePropertyChanged("RotateTimes")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property RuleName() As String
    Get
      Return Me.RuleNameField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.RuleNameField, value) <> True) Then
        Me.RuleNameField = value
        Me.RaisePropertyChanged("RuleName")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property Url() As String
    Get
      Return Me.UrlField
    End Get
    Set(ByVal value As String)
      ' Same reference test as the other strings: an equal but separately built Url string still
      ' notifies.
      If (Object.ReferenceEquals(Me.UrlField, value) <> True) Then
        Me.UrlField = value
        Me.RaisePropertyChanged("Url")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property WebSiteID() As String
    Get
      Return Me.WebSiteIDField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.WebSiteIDField, value) <> True) Then
        Me.WebSiteIDField = value
        Me.RaisePropertyChanged("WebSiteID")
      End If
    End Set
  End Property

  ''' <summary>
  ''' Each contract class declares its own event, so a listener must subscribe separately on every
  ''' object it watches.
  ''' </summary>
  Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

  Protected Sub RaisePropertyChanged(ByVal propertyName As String)
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
  End Sub
End Class

''' <summary>
''' Contract for one template, read through TemplateGetXml and TemplateGetXmls and written through
''' TemplateSaveXML; the same pattern as the other two contracts, keyed by TemplateName and
''' WebSiteID.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "3.0.0.0"), _
Serializable(), _
DataContract(Name:="CacheTemplate", [Namespace]:="http://schemas.datacontract.org/2004/07/JALREVIA.WCF")> _
Public Class CacheTemplate
  Inherits Object
  Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

  ''' <summary>
  ''' Unknown members from the service land here on deserialization and are written back when the
  ''' template is saved.
  ''' </summary>
  <System.NonSerializedAttribute()> _
  Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private ContentField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private CreateDateField As Date

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private IsEmptyField As Boolean

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private ModDateField As Date

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private TemplateNameField As String

  <System.Runtime.Serialization.OptionalFieldAttribute()> _
  Private WebSiteIDField As String

  Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
    Get
      Return Me.extensionDataField
    End Get
    Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
      Me.extensionDataField = value
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property Content() As String
    Get
      Return Me.ContentField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.ContentField, value) <> True) Then
        Me.ContentField = value
        Me.RaisePropertyChanged("Content")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property CreateDate() As Date
    Get
      Return Me.CreateDateField
    End Get
    Set(ByVal value As Date)
      If (Me.CreateDateField.Equals(value) <> True) Then
        Me.CreateDateField = value
        Me.RaisePropertyChanged("CreateDate")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property IsEmpty() As Boolean
    Get
      Return Me.IsEmptyField
    End Get
    Set(ByVal value As Boolean)
      If (Me.IsEmptyField.Equals(value) <> True) Then
        Me.IsEmptyField = value
        Me.RaisePropertyChanged("IsEmpty")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property ModDate() As Date
    Get
      Return Me.ModDateField
    End Get
    Set(ByVal value As Date)
      If (Me.ModDateField.Equals(value) <> True) Then
        Me.ModDateField = value
        Me.RaisePropertyChanged("ModDate")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property TemplateName() As String
    Get
      Return Me.TemplateNameField
    End Get
    Set(ByVal value As String)
      ' Reference comparison as in the other string setters, so renaming to an equal but distinct
      ' string still raises the event.
      If (Object.ReferenceEquals(Me.TemplateNameField, value) <> True) Then
        Me.TemplateNameField = value
        Me.RaisePropertyChanged("TemplateName")
      End If
    End Set
  End Property

  <System.Runtime.Serialization.DataMemberAttribute()> _
  Public Property WebSiteID() As String
    Get
      Return Me.WebSiteIDField
    End Get
    Set(ByVal value As String)
      If (Object.ReferenceEquals(Me.WebSiteIDField, value) <> True) Then
        Me.WebSiteIDField = value
        Me.RaisePropertyChanged("WebSiteID")
      End If
    End Set
  End Property

  Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

  Protected Sub RaisePropertyChanged(ByVal propertyName As String)
    RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
  End Sub
End Class

''' <summary>
''' Proxy built on ClientBase: each operation calls the same-named operation on Channel and returns
''' its result without checking or changing it, so transport errors and service faults surface to
''' the caller as exceptions from the channel.
''' </summary>
<System.Diagnostics.DebuggerStepThroughAttribute(), System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0")> _
Public Class ServiceWCFClient
  Inherits System.ServiceModel.ClientBase(Of JALREVIA.ALServer.IServiceWCF)
  Implements JALREVIA.ALServer.IServiceWCF

  ''' <summary>
  ''' Uses the client endpoint in the application configuration for this contract; ClientBase raises
  ''' an error when that choice is missing or ambiguous.
  ''' </summary>
  Public Sub New()
    MyBase.New()
  End Sub

  ''' <summary>
  ''' Chooses a named client endpoint from the application configuration, which decides binding and
  ''' address.
  ''' </summary>
  Public Sub New(ByVal endpointConfigurationName As String)
    MyBase.New(endpointConfigurationName)
  End Sub

  ''' <summary>
  ''' Takes binding settings from the named configuration endpoint but sends to the given address
  ''' string instead of the configured one.
  ''' </summary>
  Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
    MyBase.New(endpointConfigurationName, remoteAddress)
  End Sub

  Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
    MyBase.New(endpointConfigurationName, remoteAddress)
  End Sub

  ''' <summary>
  ''' Needs no configuration file: binding and address come entirely from the caller.
  ''' </summary>
  Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
    MyBase.New(binding, remoteAddress)
  End Sub

  ''' <summary>
  ''' Blocks until the service replies; the DataTable comes back as deserialized data, not as a live
  ''' connection, so changing it alters nothing remotely.
  ''' </summary>
  Public Function ExecDataTable(ByVal inActiveCode As String, ByVal inSQL As String, ByVal inTableNum As Integer) As System.Data.DataTable Implements ALServer.IServiceWCF.ExecDataTable
    Return MyBase.Channel.ExecDataTable(inActiveCode, inSQL, inTableNum)
  End Function

  Public Function ExecNonQuery(ByVal inActiveCode As String, ByVal inSQL As String) As Integer Implements ALServer.IServiceWCF.ExecNonQuery
    Return MyBase.Channel.ExecNonQuery(inActiveCode, inSQL)
  End Function

  Public Function ExecScalar(ByVal inActiveCode As String, ByVal inSQL As String) As String Implements ALServer.IServiceWCF.ExecScalar
    Return MyBase.Channel.ExecScalar(inActiveCode, inSQL)
  End Function

  ''' <summary>
  ''' Arguments travel in the order given here: inParam comes before inMID, the reverse of
  ''' CacheGetXML and CacheDelXML, so swapping positional string arguments between these calls
  ''' silently exchanges the two values.
  ''' </summary>
  Public Function CacheGetXMLs(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal isEmptyContent As Boolean, ByVal inParam As String, ByVal inMID As String, ByVal inOrderType As Integer) As CacheXML() Implements ALServer.IServiceWCF.CacheGetXMLs
    Return MyBase.Channel.CacheGetXMLs(inActiveCode, inWebID, inRuleName, inDataName, isEmptyContent, inParam, inMID, inOrderType)
  End Function

  ''' <summary>
  ''' Here inMID precedes inParam, matching CacheDelXML but not CacheGetXMLs.
  ''' </summary>
  Public Function CacheGetXML(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal inMID As String, ByVal inParam As String) As CacheXML Implements ALServer.IServiceWCF.CacheGetXML
    Return MyBase.Channel.CacheGetXML(inActiveCode, inWebID, inRuleName, inDataName, inMID, inParam)
  End Function

  Public Function CacheDelXML(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal inMID As String, ByVal inParam As String) As Boolean Implements ALServer.IServiceWCF.CacheDelXML
    Return MyBase.Channel.CacheDelXML(inActiveCode, inWebID, inRuleName, inDataName, inMID, inParam)
  End Function

  ''' <summary>
  ''' The whole CacheXML is serialized, ExtensionData included, so saving an entry obtained from
  ''' CacheGetXML carries back any members this class does not declare.
  ''' </summary>
  Public Function CacheSaveXML(ByVal inActiveCode As String, ByVal inCacheXML As CacheXML, ByVal isReplace As Boolean) As Integer Implements ALServer.IServiceWCF.CacheSaveXML
    Return MyBase.Channel.CacheSaveXML(inActiveCode, inCacheXML, isReplace)
  End Function

  ''' <summary>
  ''' Returns an array of rule contracts deserialized from the reply; the arguments are forwarded as
  ''' given, with no filtering on the client.
  ''' </summary>
  Public Function RuleGetXmls(ByVal inActiveCode As String, ByVal inWebID As String, ByVal isEmptyContent As Boolean, ByVal isWebRule As Boolean) As CacheRule() Implements ALServer.IServiceWCF.RuleGetXmls
    Return MyBase.Channel.RuleGetXmls(inActiveCode, inWebID, isEmptyContent, isWebRule)
  End Function

  Public Function RuleGetXml(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal isWebRule As Boolean) As CacheRule Implements ALServer.IServiceWCF.RuleGetXml
    Return MyBase.Channel.RuleGetXml(inActiveCode, inWebID, inRuleName, isWebRule)
  End Function

  ''' <summary>
  ''' Serializes the passed rule in full, extension data included, then returns the service's
  ''' Integer reply unchanged.
  ''' </summary>
  Public Function RuleSaveXML(ByVal inActiveCode As String, ByVal inCacheRule As CacheRule, ByVal isReplace As Boolean, ByVal isWebRule As Boolean) As Integer Implements ALServer.IServiceWCF.RuleSaveXML
    Return MyBase.Channel.RuleSaveXML(inActiveCode, inCacheRule, isReplace, isWebRule)
  End Function

  ''' <summary>
  ''' Forwards the clear request and returns the service's Integer reply without interpreting it.
  ''' </summary>
  Public Function RulesClear(ByVal inActiveCode As String, ByVal inWebID As String, ByVal isWebRule As Boolean) As Integer Implements ALServer.IServiceWCF.RulesClear
    Return MyBase.Channel.RulesClear(inActiveCode, inWebID, isWebRule)
  End Function

  ''' <summary>
  ''' Returns an array of template contracts as the service sends them; each element carries its own
  ''' extension data.
  ''' </summary>
  Public Function TemplateGetXmls(ByVal inActiveCode As String, ByVal inWebID As String, ByVal isEmptyContent As Boolean) As CacheTemplate() Implements ALServer.IServiceWCF.TemplateGetXmls
    Return MyBase.Channel.TemplateGetXmls(inActiveCode, inWebID, isEmptyContent)
  End Function

  Public Function TemplateGetXml(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inTemplateName As String) As CacheTemplate Implements ALServer.IServiceWCF.TemplateGetXml
    Return MyBase.Channel.TemplateGetXml(inActiveCode, inWebID, inTemplateName)
  End Function

  ''' <summary>
  ''' Serializes the whole template, including members kept in ExtensionData, and returns the
  ''' service's Integer unchanged.
  ''' </summary>
  Public Function TemplateSaveXML(ByVal inActiveCode As String, ByVal inCacheTemplate As CacheTemplate, ByVal isReplace As Boolean) As Integer Implements ALServer.IServiceWCF.TemplateSaveXML
    Return MyBase.Channel.TemplateSaveXML(inActiveCode, inCacheTemplate, isReplace)
  End Function

  ''' <summary>
  ''' Last operation of the proxy; like the others it adds no local state, so the client can be
  ''' reused for further calls while its channel stays open.
  ''' </summary>
  Public Function TemplatesClear(ByVal inActiveCode As String, ByVal inWebID As String) As Integer Implements ALServer.IServiceWCF.TemplatesClear
    Return MyBase.Channel.TemplatesClear(inActiveCode, inWebID)
  End Function
End Class

End Namespace
