' The DorteMexAuthorize service (a WCF DataContract service): the data types WsOutput holds, the
' service contract and its client, with the two operations the DorteMex dialogs call. The endpoint
' comes from the program's app.config (DorteMexAuthorizeService).
Namespace GWAuthorize

    ''' <summary>
    ''' The serializer matches the reply's elements by this contract name and namespace, so both
    ''' must stay as the service sends them or the members are not filled.
    ''' </summary>
    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/DorteMexAuthorize", Name:="GWAuthData")>
    Public Class GWAuthData
        ''' <summary>
        ''' With no Name given, the property name is the element name on the wire, so renaming a
        ''' property changes what the serializer looks for.
        ''' </summary>
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property UserID As String
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Password As String
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property GWLite As Boolean
    End Class

    <System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/DorteMexAuthorize", Name:="Status")>
    Public Class Status
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Code As Integer
        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Message As String
    End Class

    ''' <summary>
    ''' ClientBase finds its endpoint in app.config through this configuration name, so it must
    ''' equal the contract named on that endpoint entry.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute(ConfigurationName:="GWAuthorize.IDorteMexAuthorizeService")>
    Public Interface IDorteMexAuthorizeService
        ''' <summary>
        ''' Both operations take the same three arguments and return WsOutput, so only the operation
        ''' name tells them apart on the wire.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute()>
        Function GetGWAuthData(ByVal acct As Integer, ByVal pw As String, ByVal format As String) As WsOutput
        <System.ServiceModel.OperationContractAttribute()>
        Function GetGWAuthDataEncoded(ByVal acct As Integer, ByVal pw As String, ByVal format As String) As WsOutput
    End Interface

    Public Class DorteMexAuthorizeServiceClient
        Inherits System.ServiceModel.ClientBase(Of IDorteMexAuthorizeService)
        Implements IDorteMexAuthorizeService

        ''' <summary>
        ''' With no arguments ClientBase reads the endpoint for this contract from the configuration
        ''' file; more than one such endpoint makes it throw.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub

        Public Function GetGWAuthData(ByVal acct As Integer, ByVal pw As String, ByVal format As String) As WsOutput Implements IDorteMexAuthorizeService.GetGWAuthData
            ' The channel call sits in a lambda, so it runs inside WithoutWindowContext rather
            ' than before it.
            Return WithoutWindowContext(Function() Channel.GetGWAuthData(acct, pw, format))
        End Function

        Public Function GetGWAuthDataEncoded(ByVal acct As Integer, ByVal pw As String, ByVal format As String) As WsOutput Implements IDorteMexAuthorizeService.GetGWAuthDataEncoded
            Return WithoutWindowContext(Function() Channel.GetGWAuthDataEncoded(acct, pw, format))
        End Function
    End Class
End Namespace
