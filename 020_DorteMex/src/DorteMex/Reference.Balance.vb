Option Strict Off
Option Explicit On

' The newer service's additions to the proxy shared with 017 (017_CyveVan/src/DorteMex): the dollar
' balance (getBalance), a job's token and dollar usage and a bundle's dollar cost. New members come
' after the older ones on the wire.
Namespace DorteMex

    Partial Public Interface PrimaryServices
        ''' <summary>
        ''' Action is empty and any reply action is accepted. XmlSerializerFormat serializes the
        ''' getBalance and getBalanceResponse message classes with XmlSerializer, and SupportFaults
        ''' lets SOAP faults be read.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"),
         System.ServiceModel.XmlSerializerFormatAttribute(SupportFaults:=True)>
        Function getBalance(ByVal request As getBalance) As getBalanceResponse
    End Interface

    Partial Public Class PrimaryServicesClient
        ''' <summary>
        ''' Implements the contract method under a different name, and the attribute keeps it out of
        ''' normal IntelliSense. Callers are expected to use the parameterless getBalance below.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)>
        Public Function DorteMex_PrimaryServices_getBalance(ByVal request As getBalance) As getBalanceResponse Implements PrimaryServices.getBalance
            Return WithoutWindowContext(Function() Channel.getBalance(request))
        End Function

        ''' <summary>
        ''' Builds an empty request, since getBalance takes no input, and returns only the wrapped
        ''' creditBalanceRsp. Callers should check its error flag before trusting available.
        ''' </summary>
        Public Function getBalance() As creditBalanceRsp
            ' The cast is needed because the class has no getBalance that takes a request. Only
            ' the interface member reaches the renamed implementation above.
            Return CType(Me, PrimaryServices).getBalance(New getBalance()).[return]
        End Function
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="getBalance", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class getBalance
    End Class

    <System.ServiceModel.MessageContractAttribute(WrapperName:="getBalanceResponse", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.com/", IsWrapped:=True)>
    Partial Public Class getBalanceResponse
        ''' <summary>
        ''' The "return" element is read without a namespace prefix. If it is missing from the
        ''' reply, XmlSerializer leaves this field Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>
        Public [return] As creditBalanceRsp
    End Class

    ''' <summary>
    ''' Order values fix the element sequence, and the error block comes first, as in the job status
    ''' response. A reply whose elements come in a different order will not map onto these
    ''' properties.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>
    Public Class creditBalanceRsp
        ''' <summary>
        ''' When True, the code, summary and details describe the failure, and available should not
        ''' be used.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>
        Public Property [error] As Boolean
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>
        Public Property errorCode As Integer
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>
        Public Property errorDetails As String
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>
        Public Property errorSummary As String
        ''' <summary>The dollar balance left.</summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>
        Public Property available As Decimal
    End Class

    ''' <summary>Whether a job's tokens were paid or the job waits (HELD) for more tokens.</summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>
    Public Enum tokenUsageCause
        ''' <summary>
        ''' XmlSerializer writes and reads these names as text, so their spelling must match the
        ''' service's values exactly.
        ''' </summary>
        PAID
        HELD
    End Enum

    ''' <summary>
    ''' Readers subtract tokensPaid from tokensCost to get the unpaid count. For example, a cost of
    ''' 2 with 2 paid leaves nothing owed, so the field stays blank.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>
    Public Class tokenUsage
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>
        Public Property status As tokenUsageCause
        ''' <summary>
        ''' A cost of 0 marks a job priced in dollars. RebuildGWFile then writes the dollar cost
        ''' instead of a token count.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>
        Public Property tokensCost As Integer
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>
        Public Property tokensPaid As Integer
    End Class

    ''' <summary>
    ''' The cost can still change until costFinal is True. CheckGWStatus copies it into GW.CFG only
    ''' after that.
    ''' </summary>
    <System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>
    Public Class dollarUsage
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>
        Public Property cost As Decimal
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>
        Public Property costFinal As Boolean
    End Class

    Partial Public Class job
        ''' <summary>
        ''' Orders 100 and 101 place these after the older job elements. XmlSerializer runs the
        ''' initializers, so a reply without them still gives zeroed objects rather than Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=100)>
        Public Property tokenUsageData As New tokenUsage
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=101)>
        Public Property dollarUsageData As New dollarUsage
    End Class

    Partial Public Class completedDocumentBundle
        ''' <summary>
        ''' Order 100 puts this after the bundle's older elements, so replies without it still
        ''' deserialize, leaving it at 0.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=100)>
        Public Property dollarsSpent As Decimal
    End Class
End Namespace
