Namespace DorteMex

    ''' <summary>
    ''' Typed WCF client for the PrimaryServices contract. Each operation appears twice. One is a
    ''' message-contract method, hidden from IntelliSense, that passes the wrapper object to the
    ''' channel. The other is a public overload that takes the wrapper's fields. Calls block until
    ''' the service replies. Once a call faults, the channel is in the Faulted state and this
    ''' instance can make no further calls, so a new client is needed.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Public Class PrimaryServicesClient
        Inherits System.ServiceModel.ClientBase(Of CyveVan.DorteMex.PrimaryServices)
        Implements CyveVan.DorteMex.PrimaryServices

        ''' <summary>
        ''' Reads the endpoint for this contract from the application config. ClientBase throws if
        ''' the config holds none or more than one such endpoint.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        ''' <summary>
        ''' Picks the config endpoint by its name attribute, which is needed when several endpoints
        ''' share this contract.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Binding and behaviors still come from the named config endpoint; only the address is
        ''' replaced.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Builds the channel wholly in code, so no config section is required.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Hidden from IntelliSense so callers use the flattened overload below. It must stay,
        ''' because it is the member that satisfies the interface.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_getUsageReport(ByVal request As CyveVan.DorteMex.getUsageReport) As CyveVan.DorteMex.getUsageReportResponse Implements CyveVan.DorteMex.PrimaryServices.getUsageReport
            Return MyBase.Channel.getUsageReport(request)
        End Function

        Public Function getUsageReport(ByVal reportOptions As CyveVan.DorteMex.reportOptions) As CyveVan.DorteMex.usageReportRsp
            Dim inValue As CyveVan.DorteMex.getUsageReport = New CyveVan.DorteMex.getUsageReport()
            inValue.reportOptions = reportOptions
            ' The cast routes the call through the interface member rather than an overload of the
            ' same name on this class, so the request always goes out as the wrapped message. If
            ' retVal comes back Nothing, reading its return member below throws
            ' NullReferenceException.
            Dim retVal As CyveVan.DorteMex.getUsageReportResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).getUsageReport(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function registerClient(ByVal request As CyveVan.DorteMex.registerClient) As CyveVan.DorteMex.registerClientResponse Implements CyveVan.DorteMex.PrimaryServices.registerClient
            Return MyBase.Channel.registerClient(request)
        End Function

        ''' <summary>
        ''' This parameter is named preferenceTemplateXml, while updateClient and submitJob use
        ''' preferenceTemplate. Each matches its own wrapper field, so renaming either side breaks
        ''' the assignment below.
        ''' </summary>
        Public Function registerClient(ByVal client As CyveVan.DorteMex.client, ByVal preferenceTemplateXml As CyveVan.DorteMex.preferenceTemplate) As CyveVan.DorteMex.registerClientRsp
            Dim inValue As CyveVan.DorteMex.registerClient = New CyveVan.DorteMex.registerClient()
            inValue.client = client
            inValue.preferenceTemplateXml = preferenceTemplateXml
            Dim retVal As CyveVan.DorteMex.registerClientResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).registerClient(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_downloadResult(ByVal request As CyveVan.DorteMex.downloadResult) As CyveVan.DorteMex.downloadResultResponse Implements CyveVan.DorteMex.PrimaryServices.downloadResult
            Return MyBase.Channel.downloadResult(request)
        End Function

        Public Function downloadResult(ByVal job As CyveVan.DorteMex.job) As CyveVan.DorteMex.downloadResultRsp
            Dim inValue As CyveVan.DorteMex.downloadResult = New CyveVan.DorteMex.downloadResult()
            inValue.job = job
            Dim retVal As CyveVan.DorteMex.downloadResultResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).downloadResult(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function submitJob(ByVal request As CyveVan.DorteMex.submitJob) As CyveVan.DorteMex.submitJobResponse Implements CyveVan.DorteMex.PrimaryServices.submitJob
            Return MyBase.Channel.submitJob(request)
        End Function

        ''' <summary>
        ''' The job, attached files and template go out together in one request. Nothing is sent
        ''' until the channel call below.
        ''' </summary>
        Public Function submitJob(ByVal job As CyveVan.DorteMex.job, ByVal attachedFiles() As CyveVan.DorteMex.originalDocument, ByVal preferenceTemplate As CyveVan.DorteMex.preferenceTemplate) As CyveVan.DorteMex.submitJobRsp
            Dim inValue As CyveVan.DorteMex.submitJob = New CyveVan.DorteMex.submitJob()
            inValue.job = job
            inValue.attachedFiles = attachedFiles
            inValue.preferenceTemplate = preferenceTemplate
            Dim retVal As CyveVan.DorteMex.submitJobResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).submitJob(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_getJobStatus(ByVal request As CyveVan.DorteMex.getJobStatus) As CyveVan.DorteMex.getJobStatusResponse Implements CyveVan.DorteMex.PrimaryServices.getJobStatus
            Return MyBase.Channel.getJobStatus(request)
        End Function

        Public Function getJobStatus(ByVal jobQueryCriteria As CyveVan.DorteMex.jobQueryCriteria) As CyveVan.DorteMex.jobStatusQueryRsp
            Dim inValue As CyveVan.DorteMex.getJobStatus = New CyveVan.DorteMex.getJobStatus()
            inValue.jobQueryCriteria = jobQueryCriteria
            Dim retVal As CyveVan.DorteMex.getJobStatusResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).getJobStatus(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function getTokenInfo(ByVal request As CyveVan.DorteMex.getTokenInfo) As CyveVan.DorteMex.getTokenInfoResponse Implements CyveVan.DorteMex.PrimaryServices.getTokenInfo
            Return MyBase.Channel.getTokenInfo(request)
        End Function

        ''' <summary>
        ''' Takes no arguments; the request wrapper is sent with no fields set.
        ''' </summary>
        Public Function getTokenInfo() As CyveVan.DorteMex.tokenInventoryRsp
            Dim inValue As CyveVan.DorteMex.getTokenInfo = New CyveVan.DorteMex.getTokenInfo()
            Dim retVal As CyveVan.DorteMex.getTokenInfoResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).getTokenInfo(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function updateClient(ByVal request As CyveVan.DorteMex.updateClient) As CyveVan.DorteMex.updateClientResponse Implements CyveVan.DorteMex.PrimaryServices.updateClient
            Return MyBase.Channel.updateClient(request)
        End Function

        Public Function updateClient(ByVal client As CyveVan.DorteMex.client, ByVal preferenceTemplate As CyveVan.DorteMex.preferenceTemplate) As CyveVan.DorteMex.updateClientRsp
            Dim inValue As CyveVan.DorteMex.updateClient = New CyveVan.DorteMex.updateClient()
            inValue.client = client
            inValue.preferenceTemplate = preferenceTemplate
            Dim retVal As CyveVan.DorteMex.updateClientResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).updateClient(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_unregisterClient(ByVal request As CyveVan.DorteMex.unregisterClient) As CyveVan.DorteMex.unregisterClientResponse Implements CyveVan.DorteMex.PrimaryServices.unregisterClient
            Return MyBase.Channel.unregisterClient(request)
        End Function

        Public Function unregisterClient(ByVal client As CyveVan.DorteMex.client) As CyveVan.DorteMex.unregisterClientRsp
            Dim inValue As CyveVan.DorteMex.unregisterClient = New CyveVan.DorteMex.unregisterClient()
            inValue.client = client
            Dim retVal As CyveVan.DorteMex.unregisterClientResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).unregisterClient(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function isClientRegistered(ByVal request As CyveVan.DorteMex.isClientRegistered) As CyveVan.DorteMex.isClientRegisteredResponse Implements CyveVan.DorteMex.PrimaryServices.isClientRegistered
            Return MyBase.Channel.isClientRegistered(request)
        End Function

        ''' <summary>
        ''' Unlike the other client operations, this takes bare id strings rather than a client
        ''' object.
        ''' </summary>
        Public Function isClientRegistered(ByVal firmId As String, ByVal clientId As String) As CyveVan.DorteMex.isClientRegisteredRsp
            Dim inValue As CyveVan.DorteMex.isClientRegistered = New CyveVan.DorteMex.isClientRegistered()
            inValue.firmId = firmId
            inValue.clientId = clientId
            Dim retVal As CyveVan.DorteMex.isClientRegisteredResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).isClientRegistered(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_markJobDownloaded(ByVal request As CyveVan.DorteMex.markJobDownloaded) As CyveVan.DorteMex.markJobDownloadedResponse Implements CyveVan.DorteMex.PrimaryServices.markJobDownloaded
            Return MyBase.Channel.markJobDownloaded(request)
        End Function

        ''' <summary>
        ''' downloadResult never calls this. A caller that wants the job marked must make this call
        ''' separately, passing the job.
        ''' </summary>
        Public Function markJobDownloaded(ByVal job As CyveVan.DorteMex.job) As CyveVan.DorteMex.markJobDownloadedRsp
            Dim inValue As CyveVan.DorteMex.markJobDownloaded = New CyveVan.DorteMex.markJobDownloaded()
            inValue.job = job
            Dim retVal As CyveVan.DorteMex.markJobDownloadedResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).markJobDownloaded(inValue)
            Return retVal.@return
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_echo(ByVal request As CyveVan.DorteMex.echo) As CyveVan.DorteMex.echoResponse Implements CyveVan.DorteMex.PrimaryServices.echo
            Return MyBase.Channel.echo(request)
        End Function

        ''' <summary>
        ''' The only operation that returns a plain String. It needs no client or job data, so it
        ''' can check that the endpoint answers.
        ''' </summary>
        Public Function echo(ByVal words As String) As String
            Dim inValue As CyveVan.DorteMex.echo = New CyveVan.DorteMex.echo()
            inValue.words = words
            Dim retVal As CyveVan.DorteMex.echoResponse = CType(Me, CyveVan.DorteMex.PrimaryServices).echo(inValue)
            Return retVal.@return
        End Function
    End Class
End Namespace
