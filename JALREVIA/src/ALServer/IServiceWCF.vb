Option Strict On
Option Explicit On


Namespace ALServer
    
    ''' <summary>
    ''' Declares the WCF contract that a client proxy uses to call a remote server for raw SQL
    ''' execution and for reading, saving and clearing cached XML entries, rules and templates.
    ''' Every operation takes an access code string first, and most of the cache, rule and template
    ''' calls also take a web ID. Each operation is request-reply, so a call blocks until the server
    ''' answers or a fault or communication exception is raised on the client. The ConfigurationName
    ''' ties this contract to an endpoint entry in the application configuration, and each Action
    ''' string must match the one the service dispatches on.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "3.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ALServer.IServiceWCF")>  _
    Public Interface IServiceWCF
        
        ''' <summary>
        ''' The DataTable is serialized over the wire, so the caller gets a detached copy. Changes
        ''' to it are not sent back unless they go through another call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/ExecDataTable", ReplyAction:="http://tempuri.org/IServiceWCF/ExecDataTableResponse")>  _
        Function ExecDataTable(ByVal inActiveCode As String, ByVal inSQL As String, ByVal inTableNum As Integer) As System.Data.DataTable
        
        ''' <summary>
        ''' The SQL text is sent as one string with no separate parameter list. Any values must
        ''' already be embedded in inSQL before the call.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/ExecNonQuery", ReplyAction:="http://tempuri.org/IServiceWCF/ExecNonQueryResponse")>  _
        Function ExecNonQuery(ByVal inActiveCode As String, ByVal inSQL As String) As Integer
        
        ''' <summary>
        ''' The scalar comes back as a String rather than Object, so callers must convert it to the
        ''' type they need.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/ExecScalar", ReplyAction:="http://tempuri.org/IServiceWCF/ExecScalarResponse")>  _
        Function ExecScalar(ByVal inActiveCode As String, ByVal inSQL As String) As String
        
        ''' <summary>
        ''' Returns an array of CacheXML, so that type must be serializable by WCF and known to both
        ''' client and server.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/CacheGetXMLs", ReplyAction:="http://tempuri.org/IServiceWCF/CacheGetXMLsResponse")>  _
        Function CacheGetXMLs(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal isEmptyContent As Boolean, ByVal inParam As String, ByVal inMID As String, ByVal inOrderType As Integer) As ALServer.CacheXML()
        
        ''' <summary>
        ''' The single-entry lookup takes inMID before inParam, which is the reverse of
        ''' CacheGetXMLs. Positional callers must keep that order.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/CacheGetXML", ReplyAction:="http://tempuri.org/IServiceWCF/CacheGetXMLResponse")>  _
        Function CacheGetXML(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal inMID As String, ByVal inParam As String) As ALServer.CacheXML
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/CacheDelXML", ReplyAction:="http://tempuri.org/IServiceWCF/CacheDelXMLResponse")>  _
        Function CacheDelXML(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal inDataName As String, ByVal inMID As String, ByVal inParam As String) As Boolean
        
        ''' <summary>
        ''' The whole CacheXML object is sent in the request. isReplace is passed to the server
        ''' together with it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/CacheSaveXML", ReplyAction:="http://tempuri.org/IServiceWCF/CacheSaveXMLResponse")>  _
        Function CacheSaveXML(ByVal inActiveCode As String, ByVal inCacheXML As ALServer.CacheXML, ByVal isReplace As Boolean) As Integer
        
        ''' <summary>
        ''' isWebRule is sent on every rule operation, so reads, saves and clears must pass the same
        ''' value to work on the same set of rules.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/RuleGetXmls", ReplyAction:="http://tempuri.org/IServiceWCF/RuleGetXmlsResponse")>  _
        Function RuleGetXmls(ByVal inActiveCode As String, ByVal inWebID As String, ByVal isEmptyContent As Boolean, ByVal isWebRule As Boolean) As ALServer.CacheRule()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/RuleGetXml", ReplyAction:="http://tempuri.org/IServiceWCF/RuleGetXmlResponse")>  _
        Function RuleGetXml(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inRuleName As String, ByVal isWebRule As Boolean) As ALServer.CacheRule
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/RuleSaveXML", ReplyAction:="http://tempuri.org/IServiceWCF/RuleSaveXMLResponse")>  _
        Function RuleSaveXML(ByVal inActiveCode As String, ByVal inCacheRule As ALServer.CacheRule, ByVal isReplace As Boolean, ByVal isWebRule As Boolean) As Integer
        
        ''' <summary>
        ''' The Integer result is returned as the server sends it.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/RulesClear", ReplyAction:="http://tempuri.org/IServiceWCF/RulesClearResponse")>  _
        Function RulesClear(ByVal inActiveCode As String, ByVal inWebID As String, ByVal isWebRule As Boolean) As Integer
        
        ''' <summary>
        ''' Templates use the same get, save and clear pattern as rules, but without the isWebRule
        ''' flag.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/TemplateGetXmls", ReplyAction:="http://tempuri.org/IServiceWCF/TemplateGetXmlsResponse")>  _
        Function TemplateGetXmls(ByVal inActiveCode As String, ByVal inWebID As String, ByVal isEmptyContent As Boolean) As ALServer.CacheTemplate()
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/TemplateGetXml", ReplyAction:="http://tempuri.org/IServiceWCF/TemplateGetXmlResponse")>  _
        Function TemplateGetXml(ByVal inActiveCode As String, ByVal inWebID As String, ByVal inTemplateName As String) As ALServer.CacheTemplate
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/TemplateSaveXML", ReplyAction:="http://tempuri.org/IServiceWCF/TemplateSaveXMLResponse")>  _
        Function TemplateSaveXML(ByVal inActiveCode As String, ByVal inCacheTemplate As ALServer.CacheTemplate, ByVal isReplace As Boolean) As Integer
        
        ''' <summary>
        ''' Takes only the access code and web ID. Unlike RulesClear, there is no flag to choose a
        ''' subset.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IServiceWCF/TemplatesClear", ReplyAction:="http://tempuri.org/IServiceWCF/TemplatesClearResponse")>  _
        Function TemplatesClear(ByVal inActiveCode As String, ByVal inWebID As String) As Integer
        
    End Interface
    
End Namespace
