' Defines the data contracts for an XML web service: report options, job query criteria, an
' uploaded document, a preference template and a token inventory. Each class holds private backing
' fields behind public properties, and XmlSerializer attributes set the element order, the
' namespace form and the binary encoding for each property. Every setter stores the new value and
' then raises PropertyChanged with the property's name, so data-bound views are notified of
' changes. Value-type members that may be left out of a message, such as jobStatus and date, are
' paired with a Specified flag that the caller must set for the element to be written.
Option Strict On
Option Explicit On

Imports System
Imports System.Diagnostics
Imports System.Xml.Serialization
Imports System.ComponentModel

Namespace DorteMex
    
    ''' <summary>
    ''' Holds which reports to ask for and the date range as two strings. All four properties are
    ''' plain values, and each setter raises PropertyChanged after storing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class reportOptions
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private jobReportField As Boolean
        
        Private tradesReportField As Boolean
        
        ''' <summary>
        ''' The date bounds are kept as text, so no parsing or range check takes place here. A
        ''' from-date later than the to-date is stored and sent unchanged.
        ''' </summary>
        Private fromDateField As String
        
        Private toDateField As String
        
        ''' <summary>
        ''' Order fixes this element's position in the serialized sequence. XmlSerializer requires
        ''' that, once any member uses Order, every serialized member of the class also has one, so
        ''' a new property needs its own unique Order value.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property jobReport() As Boolean
            Get
                Return Me.jobReportField
            End Get
            Set
                ' The field is assigned before the event is raised, so a handler that reads
                ' jobReport back sees the new value. The event fires even when the value is
                ' unchanged.
                Me.jobReportField = value
                Me.RaisePropertyChanged("jobReport")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property tradesReport() As Boolean
            Get
                Return Me.tradesReportField
            End Get
            Set
                Me.tradesReportField = value
                Me.RaisePropertyChanged("tradesReport")
            End Set
        End Property
        
        ''' <summary>
        ''' Unqualified form writes the child element without the type's namespace prefix, which
        ''' matches the element layout the service's schema expects.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property fromDate() As String
            Get
                Return Me.fromDateField
            End Get
            Set
                ' A Nothing string is stored as is. XmlSerializer then leaves the fromDate element
                ' out of the message rather than writing an empty one.
                Me.fromDateField = value
                Me.RaisePropertyChanged("fromDate")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property toDate() As String
            Get
                Return Me.toDateField
            End Get
            Set
                Me.toDateField = value
                Me.RaisePropertyChanged("toDate")
            End Set
        End Property
        
        ''' <summary>
        ''' Raised by every property setter. Handlers get the instance as sender and the property
        ''' name as a string.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' The only place the event is raised. Because the name is passed as a literal, renaming a
        ''' property without changing the matching string in its setter breaks bindings that listen
        ''' for that name.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' In Visual Basic, RaiseEvent does nothing when no handler is attached, so no Nothing
            ' check is needed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Filters for a job lookup by client id, job id and job status. The two id strings are left
    ''' out of the XML when they are Nothing, and the status is written only when jobStatusSpecified
    ''' is True.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class jobQueryCriteria
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private clientIdField As String
        
        Private jobIdField As String
        
        ''' <summary>
        ''' Holds the default value of jobStatusType until it is set. Because it is a field of that
        ''' type rather than a reference, it cannot be Nothing, so whether it is sent depends on the
        ''' flag below.
        ''' </summary>
        Private jobStatusField As jobStatusType
        
        ''' <summary>
        ''' Backing field for jobStatusSpecified. It starts False, so a new instance serializes
        ''' without a jobStatus element.
        ''' </summary>
        Private jobStatusFieldSpecified As Boolean
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property clientId() As String
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
                Me.RaisePropertyChanged("clientId")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property jobId() As String
            Get
                Return Me.jobIdField
            End Get
            Set
                Me.jobIdField = value
                Me.RaisePropertyChanged("jobId")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property jobStatus() As jobStatusType
            Get
                Return Me.jobStatusField
            End Get
            Set
                ' Setting jobStatus does not touch jobStatusSpecified. A caller who wants the
                ' status sent must also set jobStatusSpecified to True, or the value is silently
                ' left out.
                Me.jobStatusField = value
                Me.RaisePropertyChanged("jobStatus")
            End Set
        End Property
        
        ''' <summary>
        ''' XmlSerializer recognizes a Boolean named after a member plus "Specified". On output it
        ''' writes jobStatus only when this is True, and on input it sets this to True when the
        ''' element is present. XmlIgnore stops the flag from being written as its own element.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property jobStatusSpecified() As Boolean
            Get
                Return Me.jobStatusFieldSpecified
            End Get
            Set
                Me.jobStatusFieldSpecified = value
                Me.RaisePropertyChanged("jobStatusSpecified")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Carries a stored document with its client id, date, raw bytes and id. The date is sent only
    ''' when dateSpecified is True, and the bytes travel as base64 text.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class originalDocument
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        Private clientIdField As String
        
        Private dateField As Date
        
        ''' <summary>
        ''' Starts False, which keeps the date element out of the XML until a caller opts in.
        ''' </summary>
        Private dateFieldSpecified As Boolean
        
        Private documentField() As Byte
        
        Private idField As String
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property clientId() As String
            Get
                Return Me.clientIdField
            End Get
            Set
                Me.clientIdField = value
                Me.RaisePropertyChanged("clientId")
            End Set
        End Property
        
        ''' <summary>
        ''' The brackets let the reserved word Date serve as a property name. The XML element is
        ''' still named "date".
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property [date]() As Date
            Get
                Return Me.dateField
            End Get
            Set
                Me.dateField = value
                ' The notification name is the unbracketed identifier, which is the name binding
                ' code sees.
                Me.RaisePropertyChanged("date")
            End Set
        End Property
        
        ''' <summary>
        ''' Works with [date] the same way jobStatusSpecified works with jobStatus: assigning [date]
        ''' leaves this flag unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property dateSpecified() As Boolean
            Get
                Return Me.dateFieldSpecified
            End Get
            Set
                Me.dateFieldSpecified = value
                Me.RaisePropertyChanged("dateSpecified")
            End Set
        End Property
        
        ''' <summary>
        ''' The base64Binary data type makes XmlSerializer write the array as base64 text, so every
        ''' 3 bytes become 4 characters. A 300-byte file is sent as 400 characters. A Nothing array
        ''' leaves the element out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=2)>  _
        Public Property document() As Byte()
            Get
                Return Me.documentField
            End Get
            Set
                ' The array reference itself is stored, so changes the caller later makes to the
                ' same array show up here without raising PropertyChanged.
                Me.documentField = value
                Me.RaisePropertyChanged("document")
            End Set
        End Property
        
        ''' <summary>
        ''' The id comes last in element order, after the document bytes, so it is read only after
        ''' the whole base64 payload has been parsed.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Holds a client's output preferences: many Boolean switches, text settings such as email,
    ''' template, url and preparedBy, and two binary payloads (document and logo). The 23 elements
    ''' are written in their Order sequence from 0 to 22.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class preferenceTemplate
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The Boolean fields default to False, and False is still written as an element, so an
        ''' unset switch is sent as an explicit false rather than being left out.
        ''' </summary>
        Private clientIdFlagField As Boolean
        
        Private clientNameFlagField As Boolean
        
        Private dateFlagField As Boolean
        
        Private deleteBlankpageFlagField As Boolean
        
        Private deleteJobdataFlagField As Boolean
        
        ''' <summary>
        ''' Binary fields are arrays and default to Nothing, in which case their elements are not
        ''' written.
        ''' </summary>
        Private documentField() As Byte
        
        Private emailField As String
        
        Private emailFlagField As Boolean
        
        Private firmIdField As String
        
        Private idField As String
        
        Private logoField() As Byte
        
        Private logoFlagField As Boolean
        
        Private pageFlagField As Boolean
        
        Private preparedByField As String
        
        Private preparedByFlagField As Boolean
        
        Private reorderBookmarkFlagField As Boolean
        
        Private repaginationFlagField As Boolean
        
        Private resubmitJobFlagField As Boolean
        
        Private summaryFlagField As Boolean
        
        Private templateField As String
        
        Private templateFlagField As Boolean
        
        Private urlField As String
        
        Private urlFlagField As Boolean
        
        ''' <summary>
        ''' Each flag is stored and serialized on its own. No code in this class links a flag to the
        ''' value next to it, so emailFlag can be True while email is Nothing.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property clientIdFlag() As Boolean
            Get
                Return Me.clientIdFlagField
            End Get
            Set
                Me.clientIdFlagField = value
                Me.RaisePropertyChanged("clientIdFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property clientNameFlag() As Boolean
            Get
                Return Me.clientNameFlagField
            End Get
            Set
                Me.clientNameFlagField = value
                Me.RaisePropertyChanged("clientNameFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property dateFlag() As Boolean
            Get
                Return Me.dateFlagField
            End Get
            Set
                Me.dateFlagField = value
                Me.RaisePropertyChanged("dateFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property deleteBlankpageFlag() As Boolean
            Get
                Return Me.deleteBlankpageFlagField
            End Get
            Set
                Me.deleteBlankpageFlagField = value
                Me.RaisePropertyChanged("deleteBlankpageFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property deleteJobdataFlag() As Boolean
            Get
                Return Me.deleteJobdataFlagField
            End Get
            Set
                Me.deleteJobdataFlagField = value
                Me.RaisePropertyChanged("deleteJobdataFlag")
            End Set
        End Property
        
        ''' <summary>
        ''' Encoded as base64 in the same way as originalDocument.document. Its Order of 5 places it
        ''' between the Boolean flags and the email element.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=5)>  _
        Public Property document() As Byte()
            Get
                Return Me.documentField
            End Get
            Set
                Me.documentField = value
                Me.RaisePropertyChanged("document")
            End Set
        End Property
        
        ''' <summary>
        ''' Stored as given, with no format check. An empty string is written as an empty element,
        ''' while Nothing is left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=6)>  _
        Public Property email() As String
            Get
                Return Me.emailField
            End Get
            Set
                Me.emailField = value
                Me.RaisePropertyChanged("email")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)>  _
        Public Property emailFlag() As Boolean
            Get
                Return Me.emailFlagField
            End Get
            Set
                Me.emailFlagField = value
                Me.RaisePropertyChanged("emailFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=8)>  _
        Public Property firmId() As String
            Get
                Return Me.firmIdField
            End Get
            Set
                Me.firmIdField = value
                Me.RaisePropertyChanged("firmId")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=9)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        ''' <summary>
        ''' The logo bytes are also base64 encoded. Large images grow the message by about a third.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=10)>  _
        Public Property logo() As Byte()
            Get
                Return Me.logoField
            End Get
            Set
                Me.logoField = value
                Me.RaisePropertyChanged("logo")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=11)>  _
        Public Property logoFlag() As Boolean
            Get
                Return Me.logoFlagField
            End Get
            Set
                Me.logoFlagField = value
                Me.RaisePropertyChanged("logoFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=12)>  _
        Public Property pageFlag() As Boolean
            Get
                Return Me.pageFlagField
            End Get
            Set
                Me.pageFlagField = value
                Me.RaisePropertyChanged("pageFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=13)>  _
        Public Property preparedBy() As String
            Get
                Return Me.preparedByField
            End Get
            Set
                Me.preparedByField = value
                Me.RaisePropertyChanged("preparedBy")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=14)>  _
        Public Property preparedByFlag() As Boolean
            Get
                Return Me.preparedByFlagField
            End Get
            Set
                Me.preparedByFlagField = value
                Me.RaisePropertyChanged("preparedByFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=15)>  _
        Public Property reorderBookmarkFlag() As Boolean
            Get
                Return Me.reorderBookmarkFlagField
            End Get
            Set
                Me.reorderBookmarkFlagField = value
                Me.RaisePropertyChanged("reorderBookmarkFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=16)>  _
        Public Property repaginationFlag() As Boolean
            Get
                Return Me.repaginationFlagField
            End Get
            Set
                Me.repaginationFlagField = value
                Me.RaisePropertyChanged("repaginationFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=17)>  _
        Public Property resubmitJobFlag() As Boolean
            Get
                Return Me.resubmitJobFlagField
            End Get
            Set
                Me.resubmitJobFlagField = value
                Me.RaisePropertyChanged("resubmitJobFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=18)>  _
        Public Property summaryFlag() As Boolean
            Get
                Return Me.summaryFlagField
            End Get
            Set
                Me.summaryFlagField = value
                Me.RaisePropertyChanged("summaryFlag")
            End Set
        End Property
        
        ''' <summary>
        ''' Template is text, unlike document, which holds bytes. The two are separate elements and
        ''' neither one is derived from the other.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=19)>  _
        Public Property template() As String
            Get
                Return Me.templateField
            End Get
            Set
                Me.templateField = value
                Me.RaisePropertyChanged("template")
            End Set
        End Property
        
        ''' <summary>
        ''' Order 20 sits between template and url. Inserting a new element in the middle means
        ''' renumbering the ones after it to keep the sequence unique.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=20)>  _
        Public Property templateFlag() As Boolean
            Get
                Return Me.templateFlagField
            End Get
            Set
                Me.templateFlagField = value
                Me.RaisePropertyChanged("templateFlag")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=21)>  _
        Public Property url() As String
            Get
                Return Me.urlField
            End Get
            Set
                Me.urlField = value
                Me.RaisePropertyChanged("url")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=22)>  _
        Public Property urlFlag() As Boolean
            Get
                Return Me.urlFlagField
            End Get
            Set
                Me.urlFlagField = value
                Me.RaisePropertyChanged("urlFlag")
            End Set
        End Property
        
        ''' <summary>
        ''' The same notification contract as the other classes: one event, raised after each store.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    ''' <summary>
    ''' Reports token counts for one office as whole numbers. Each count is serialized even when it
    ''' is zero, and the class does not relate the counts to one another.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Public Class tokenInventory
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Integer fields start at 0, so an instance that was never filled in still sends zeros for
        ''' all four counts.
        ''' </summary>
        Private balanceField As Integer
        
        Private boughtField As Integer
        
        Private officeIdField As String
        
        Private onHoldField As Integer
        
        Private spentField As Integer
        
        ''' <summary>
        ''' The balance is stored as received. It is not recalculated from bought, spent or onHold,
        ''' and a setter changing one count leaves the others unchanged.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property balance() As Integer
            Get
                Return Me.balanceField
            End Get
            Set
                Me.balanceField = value
                Me.RaisePropertyChanged("balance")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property bought() As Integer
            Get
                Return Me.boughtField
            End Get
            Set
                Me.boughtField = value
                Me.RaisePropertyChanged("bought")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property officeId() As String
            Get
                Return Me.officeIdField
            End Get
            Set
                Me.officeIdField = value
                Me.RaisePropertyChanged("officeId")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property onHold() As Integer
            Get
                Return Me.onHoldField
            End Get
            Set
                ' A negative or out-of-step value is accepted without a check. Any consistency
                ' rule between counts is left to the caller.
                Me.onHoldField = value
                Me.RaisePropertyChanged("onHold")
            End Set
        End Property
        
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property spent() As Integer
            Get
                Return Me.spentField
            End Get
            Set
                Me.spentField = value
                Me.RaisePropertyChanged("spent")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Each class declares its own copy of this method and event, so changing how notifications
        ''' work means editing all five classes.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
End Namespace
