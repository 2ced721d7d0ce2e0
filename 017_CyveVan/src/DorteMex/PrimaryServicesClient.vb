''' <summary>
''' Makes a blocking service call with no synchronization context on the calling thread. Under Mono
''' the HTTP stack goes on with a request on the context of the thread that started it; a window's
''' thread, blocked in the call, never runs that part, so the call waited out its timeout.
''' </summary>
Friend Module ServiceCalls
    ''' <summary>
    ''' Saves the calling thread's synchronization context, clears it while serviceCall runs
    ''' synchronously on this same thread, then puts it back. The result of serviceCall is returned
    ''' unchanged, and any exception it throws reaches the caller unchanged.
    ''' </summary>
    Friend Function WithoutWindowContext(Of T)(ByVal serviceCall As Func(Of T)) As T
        ' The saved value may be Nothing if the thread had no context to begin with; restoring
        ' then simply leaves the thread with none, as before.
        Dim context As System.Threading.SynchronizationContext = System.Threading.SynchronizationContext.Current
        ' Clearing happens before serviceCall is invoked, so the whole HTTP exchange inside the
        ' lambda starts on a thread where SynchronizationContext.Current is Nothing.
        System.Threading.SynchronizationContext.SetSynchronizationContext(Nothing)
        Try
            Return serviceCall()
        Finally
            ' Restoring inside Finally returns the thread its original context even when the call
            ' fails or times out. Without this, SynchronizationContext.Current would stay Nothing
            ' on that thread for any later code that reads it.
            System.Threading.SynchronizationContext.SetSynchronizationContext(context)
        End Try
    End Function
End Module

Namespace DorteMex

    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")>  _
    Partial Public Class PrimaryServicesClient
        Inherits System.ServiceModel.ClientBase(Of PrimaryServices)
        Implements PrimaryServices

        ''' <summary>
        ''' Each constructor only forwards to ClientBase, which resolves the endpoint either from
        ''' configuration, optionally with an overriding address, or from the explicit binding and
        ''' address.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' The interface members take and return the request and response wrapper types. Each of
        ''' them sends the channel call through WithoutWindowContext, and every public convenience
        ''' overload in this class reaches the channel only through one of them.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_getUsageReport(ByVal request As getUsageReport) As getUsageReportResponse Implements PrimaryServices.getUsageReport
            ' Channel is the ClientBase proxy for the PrimaryServices contract. The lambda
            ' captures request, so the message is built before the context is cleared.
            Return WithoutWindowContext(Function() Channel.getUsageReport(request))
        End Function

        ''' <summary>
        ''' Packs the single argument into a getUsageReport message, sends it through the interface
        ''' member, and unwraps the response's return member.
        ''' </summary>
        Public Function getUsageReport(ByVal reportOptions As reportOptions) As usageReportRsp
            Dim inValue As getUsageReport = New getUsageReport()
            inValue.reportOptions = reportOptions
            ' The cast binds to the interface member, here implemented under a different name, so
            ' the call takes the WithoutWindowContext route rather than calling Channel directly.
            Dim retVal As getUsageReportResponse = CType(Me, PrimaryServices).getUsageReport(inValue)
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function registerClient(ByVal request As registerClient) As registerClientResponse Implements PrimaryServices.registerClient
            ' This member shares the name registerClient with the overload below; VB tells them
            ' apart by parameter list, the wrapper type here versus client plus template there.
            Return WithoutWindowContext(Function() Channel.registerClient(request))
        End Function

        Public Function registerClient(ByVal client As client, ByVal preferenceTemplateXml As preferenceTemplate) As registerClientRsp
            Dim inValue As registerClient = New registerClient()
            inValue.client = client
            ' In the registerClient message this member is named preferenceTemplateXml, while the
            ' updateClient message uses preferenceTemplate. Each assignment must match its own
            ' wrapper type.
            inValue.preferenceTemplateXml = preferenceTemplateXml
            ' Without the cast, registerClient(inValue) inside the class would still resolve by
            ' argument type, but the cast makes the interface binding explicit for every operation
            ' alike.
            Dim retVal As registerClientResponse = CType(Me, PrimaryServices).registerClient(inValue)
            ' The brackets escape the keyword Return so that the response wrapper's member named
            ' return can be read.
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_downloadResult(ByVal request As downloadResult) As downloadResultResponse Implements PrimaryServices.downloadResult
            Return WithoutWindowContext(Function() Channel.downloadResult(request))
        End Function

        Public Function downloadResult(ByVal job As job) As downloadResultRsp
            Dim inValue As downloadResult = New downloadResult()
            inValue.job = job
            Dim retVal As downloadResultResponse = CType(Me, PrimaryServices).downloadResult(inValue)
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function submitJob(ByVal request As submitJob) As submitJobResponse Implements PrimaryServices.submitJob
            Return WithoutWindowContext(Function() Channel.submitJob(request))
        End Function

        ''' <summary>
        ''' The attachedFiles array is assigned to the message as given, so Nothing or an empty
        ''' array is sent exactly as passed.
        ''' </summary>
        Public Function submitJob(ByVal job As job, ByVal attachedFiles() As originalDocument, ByVal preferenceTemplate As preferenceTemplate) As submitJobRsp
            Dim inValue As submitJob = New submitJob()
            inValue.job = job
            inValue.attachedFiles = attachedFiles
            inValue.preferenceTemplate = preferenceTemplate
            Dim retVal As submitJobResponse = CType(Me, PrimaryServices).submitJob(inValue)
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_getJobStatus(ByVal request As getJobStatus) As getJobStatusResponse Implements PrimaryServices.getJobStatus
            Return WithoutWindowContext(Function() Channel.getJobStatus(request))
        End Function

        Public Function getJobStatus(ByVal jobQueryCriteria As jobQueryCriteria) As jobStatusQueryRsp
            Dim inValue As getJobStatus = New getJobStatus()
            inValue.jobQueryCriteria = jobQueryCriteria
            Dim retVal As getJobStatusResponse = CType(Me, PrimaryServices).getJobStatus(inValue)
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function getTokenInfo(ByVal request As getTokenInfo) As getTokenInfoResponse Implements PrimaryServices.getTokenInfo
            Return WithoutWindowContext(Function() Channel.getTokenInfo(request))
        End Function

        ''' <summary>
        ''' getTokenInfo takes no arguments, so the request wrapper is sent with no members set.
        ''' </summary>
        Public Function getTokenInfo() As tokenInventoryRsp
            Dim inValue As getTokenInfo = New getTokenInfo()
            Dim retVal As getTokenInfoResponse = CType(Me, PrimaryServices).getTokenInfo(inValue)
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function updateClient(ByVal request As updateClient) As updateClientResponse Implements PrimaryServices.updateClient
            Return WithoutWindowContext(Function() Channel.updateClient(request))
        End Function

        Public Function updateClient(ByVal client As client, ByVal preferenceTemplate As preferenceTemplate) As updateClientRsp
            Dim inValue As updateClient = New updateClient()
            inValue.client = client
            inValue.preferenceTemplate = preferenceTemplate
            Dim retVal As updateClientResponse = CType(Me, PrimaryServices).updateClient(inValue)
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_unregisterClient(ByVal request As unregisterClient) As unregisterClientResponse Implements PrimaryServices.unregisterClient
            Return WithoutWindowContext(Function() Channel.unregisterClient(request))
        End Function

        Public Function unregisterClient(ByVal client As client) As unregisterClientRsp
            Dim inValue As unregisterClient = New unregisterClient()
            inValue.client = client
            Dim retVal As unregisterClientResponse = CType(Me, PrimaryServices).unregisterClient(inValue)
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function isClientRegistered(ByVal request As isClientRegistered) As isClientRegisteredResponse Implements PrimaryServices.isClientRegistered
            Return WithoutWindowContext(Function() Channel.isClientRegistered(request))
        End Function

        ''' <summary>
        ''' firmId and clientId are plain strings copied into the message. No check for Nothing or
        ''' empty values is made here before sending.
        ''' </summary>
        Public Function isClientRegistered(ByVal firmId As String, ByVal clientId As String) As isClientRegisteredRsp
            Dim inValue As isClientRegistered = New isClientRegistered()
            inValue.firmId = firmId
            inValue.clientId = clientId
            Dim retVal As isClientRegisteredResponse = CType(Me, PrimaryServices).isClientRegistered(inValue)
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_markJobDownloaded(ByVal request As markJobDownloaded) As markJobDownloadedResponse Implements PrimaryServices.markJobDownloaded
            Return WithoutWindowContext(Function() Channel.markJobDownloaded(request))
        End Function

        ''' <summary>
        ''' Uses the same job-wrapping pattern as downloadResult, but sends a markJobDownloaded
        ''' message and returns its own response type.
        ''' </summary>
        Public Function markJobDownloaded(ByVal job As job) As markJobDownloadedRsp
            Dim inValue As markJobDownloaded = New markJobDownloaded()
            inValue.job = job
            Dim retVal As markJobDownloadedResponse = CType(Me, PrimaryServices).markJobDownloaded(inValue)
            Return retVal.[return]
        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_echo(ByVal request As echo) As echoResponse Implements PrimaryServices.echo
            Return WithoutWindowContext(Function() Channel.echo(request))
        End Function

        ''' <summary>
        ''' Unlike the other operations, echo sends and returns a plain String, taken from the
        ''' response wrapper's return member.
        ''' </summary>
        Public Function echo(ByVal words As String) As String
            Dim inValue As echo = New echo()
            inValue.words = words
            Dim retVal As echoResponse = CType(Me, PrimaryServices).echo(inValue)
            Return retVal.[return]
        End Function
    End Class
End Namespace
