' The PrimaryServices service contract (SOAP 1.1, XmlSerializer format) and the request and response
' message contracts its client (PrimaryServicesClient) calls, in the generated style of Reference.vb.
' getUsageReport's request stands in Reference.2.vb.
Namespace DorteMex

    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ServiceModel.ServiceContractAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", ConfigurationName:="DorteMex.PrimaryServices")>
    Partial Public Interface PrimaryServices
        ''' <summary>
        ''' Every operation sends an empty SOAP action and accepts a reply carrying any action. On
        ''' the wire, requests therefore differ only by their wrapper element's name.
        ''' XmlSerializerFormat with SupportFaults has the XmlSerializer read the reply body and
        ''' also any SOAP fault detail. Each operation takes exactly one wrapped request message and
        ''' returns exactly one wrapped response message.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function getUsageReport(ByVal request As getUsageReport) As getUsageReportResponse
        ''' <summary>
        ''' The request wrapper carries a client element followed by a preferenceTemplateXml
        ''' element. The reply's return element is read as a registerClientRsp.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function registerClient(ByVal request As registerClient) As registerClientResponse
        ''' <summary>
        ''' Sends one job inside a downloadResult wrapper and reads the reply's return element as a
        ''' downloadResultRsp.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function downloadResult(ByVal request As downloadResult) As downloadResultResponse
        ''' <summary>
        ''' Sends three body parts in a fixed order: the job, then zero or more attachedFiles
        ''' elements, then the preference template. The reply is read as a submitJobRsp.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function submitJob(ByVal request As submitJob) As submitJobResponse
        ''' <summary>
        ''' Sends the query criteria and reads the status reply as a jobStatusQueryRsp.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function getJobStatus(ByVal request As getJobStatus) As getJobStatusResponse
        ''' <summary>
        ''' The request class has no body members, so the message body is just an empty getTokenInfo
        ''' wrapper element. The reply is read as a tokenInventoryRsp.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function getTokenInfo(ByVal request As getTokenInfo) As getTokenInfoResponse
        ''' <summary>
        ''' Has the same shape as registerClient, except that the second element is named
        ''' preferenceTemplate rather than preferenceTemplateXml.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function updateClient(ByVal request As updateClient) As updateClientResponse
        ''' <summary>
        ''' Sends only a client element and reads the reply as an unregisterClientRsp.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function unregisterClient(ByVal request As unregisterClient) As unregisterClientResponse
        ''' <summary>
        ''' Identifies the client by two plain strings, firmId then clientId, rather than by a
        ''' client object.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function isClientRegistered(ByVal request As isClientRegistered) As isClientRegisteredResponse
        ''' <summary>
        ''' Sends the job back in a markJobDownloaded wrapper and reads the reply as a
        ''' markJobDownloadedRsp.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function markJobDownloaded(ByVal request As markJobDownloaded) As markJobDownloadedResponse
        ''' <summary>
        ''' Sends one string and receives one string back, so the round trip involves no other
        ''' contract types.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function echo(ByVal request As echo) As echoResponse
    End Interface

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="getUsageReportResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class getUsageReportResponse

        ''' <summary>
        ''' The brackets escape the Return keyword. The XML element is still named return, because
        ''' no name is given and the field name is used. Unqualified means this child is written and
        ''' read without a namespace, even though its wrapper is in the service namespace. Every
        ''' response class below follows this same pattern.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As usageReportRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="registerClient", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class registerClient

        ''' <summary>
        ''' Order 0 puts client first inside the wrapper. Since XmlElementAttribute does not set
        ''' IsNullable, a Nothing client is left out of the message rather than sent as a nil
        ''' element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public client As client

        ''' <summary>
        ''' With no name in XmlElementAttribute, the field name becomes the element name. Renaming
        ''' this field therefore renames preferenceTemplateXml on the wire.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=1),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public preferenceTemplateXml As preferenceTemplate
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="registerClientResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class registerClientResponse

        ''' <summary>
        ''' The registration result, read from the unqualified return element of the
        ''' registerClientResponse wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As registerClientRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="downloadResult", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class downloadResult

        ''' <summary>
        ''' The job to fetch a result for is the only body member, so the downloadResult wrapper
        ''' holds just this element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public job As job
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="downloadResultResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class downloadResultResponse

        ''' <summary>
        ''' Read from the return element. If the reply has no such element, this field stays
        ''' Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As downloadResultRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="submitJob", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class submitJob

        ''' <summary>
        ''' Order 0 places the job element before any attached files.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public job As job

        ''' <summary>
        ''' Naming the element on an array field writes each originalDocument as its own
        ''' attachedFiles element, directly inside the wrapper with no enclosing array element. For
        ''' example, two files produce two sibling attachedFiles elements between job and
        ''' preferenceTemplate. An empty array or Nothing writes none.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=1),
         System.Xml.Serialization.XmlElementAttribute("attachedFiles", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public attachedFiles As originalDocument()

        ''' <summary>
        ''' Order 2 keeps the template after all attachedFiles elements. Changing any Order value
        ''' here reorders the XML sent.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=2),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public preferenceTemplate As preferenceTemplate
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="submitJobResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class submitJobResponse

        ''' <summary>
        ''' The submission result, read as a submitJobRsp from the return element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As submitJobRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="getJobStatus", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class getJobStatus

        ''' <summary>
        ''' The criteria object is the whole request body, sent as an unqualified jobQueryCriteria
        ''' element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public jobQueryCriteria As jobQueryCriteria
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="getJobStatusResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class getJobStatusResponse

        ''' <summary>
        ''' The status reply, read from return as a jobStatusQueryRsp.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As jobStatusQueryRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="getTokenInfo", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class getTokenInfo
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="getTokenInfoResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class getTokenInfoResponse

        ''' <summary>
        ''' The token reply, read from return as a tokenInventoryRsp.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As tokenInventoryRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="updateClient", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class updateClient

        ''' <summary>
        ''' Order 0 puts client first. Its element name and type match registerClient's first
        ''' member, so the same client object fits both requests.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public client As client

        ''' <summary>
        ''' Unlike registerClient's preferenceTemplateXml, this element takes its name from this
        ''' field, preferenceTemplate. The two fields cannot be renamed to match without changing
        ''' one of the messages.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=1),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public preferenceTemplate As preferenceTemplate
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="updateClientResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class updateClientResponse

        ''' <summary>
        ''' The update result, read from return as an updateClientRsp.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As updateClientRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="unregisterClient", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class unregisterClient

        ''' <summary>
        ''' The only body member of the unregisterClient wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public client As client
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="unregisterClientResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class unregisterClientResponse

        ''' <summary>
        ''' The unregistration result, read from return as an unregisterClientRsp.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As unregisterClientRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="isClientRegistered", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class isClientRegistered

        ''' <summary>
        ''' Order 0 sends firmId before clientId. A Nothing string is omitted rather than sent
        ''' empty.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public firmId As String

        ''' <summary>
        ''' Order 1 puts clientId second inside the isClientRegistered wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=1),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public clientId As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="isClientRegisteredResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class isClientRegisteredResponse

        ''' <summary>
        ''' The answer, read from return as an isClientRegisteredRsp.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As isClientRegisteredRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="markJobDownloaded", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class markJobDownloaded

        ''' <summary>
        ''' The job to mark is the whole request body, sent as an unqualified job element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public job As job
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="markJobDownloadedResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class markJobDownloadedResponse

        ''' <summary>
        ''' The acknowledgement, read from return as a markJobDownloadedRsp.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As markJobDownloadedRsp
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="echo", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class echo

        ''' <summary>
        ''' The text sent in an unqualified words element inside the echo wrapper.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public words As String
    End Class

    <System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),
     System.ServiceModel.MessageContractAttribute(WrapperName:="echoResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class echoResponse

        ''' <summary>
        ''' The string returned by the service, read from the return element. It stays Nothing if
        ''' that element is absent.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As String
    End Class

End Namespace
