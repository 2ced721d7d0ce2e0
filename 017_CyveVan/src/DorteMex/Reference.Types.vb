' Defines the data shapes exchanged as XML with a web service: job records, finished document
' bundles, client records, usage-report bundles, a response base class carrying error status with
' ten reply subclasses, and a wrapped request message for the usage-report call. Every property
' wraps a private field, and its setter stores the value and then raises PropertyChanged with the
' property's name, so bound views refresh after each assignment. XmlSerializer attributes fix each
' element's order and unqualified form, and the Boolean ...Specified properties decide whether
' optional date and status values appear in the XML at all. Reply types inherit queryResponse, so
' a caller reads the inherited error fields alongside whatever payload property a subclass adds.
Option Strict Off
Option Explicit On


Namespace DorteMex
    
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class job
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Backing fields are read and written only by their matching properties; assigning a field
        ''' directly would store the value but skip the PropertyChanged notification that the
        ''' property setter raises.
        ''' </summary>
        Private clientIdField As String
        
        ''' <summary>
        ''' String fields start as Nothing, and XmlSerializer leaves a Nothing string's element out
        ''' of the XML entirely, whereas an empty string is written as an empty element, so the two
        ''' look different to the service.
        ''' </summary>
        Private clientNameField As String
        
        ''' <summary>
        ''' A Date cannot hold Nothing, so an unset completedTime simply holds Date's default value;
        ''' only completedTimeFieldSpecified records whether a real time is present.
        ''' </summary>
        Private completedTimeField As Date
        
        ''' <summary>
        ''' XmlSerializer treats a Boolean member named as another member plus "Specified" as that
        ''' member's presence flag: when False the completedTime element is not written, and when
        ''' reading it is set True if the element was present.
        ''' </summary>
        Private completedTimeFieldSpecified As Boolean
        
        ''' <summary>
        ''' erroCode has no Specified partner, so it is always written, as 0 when never assigned,
        ''' and it is a separate field from queryResponse.errorCode.
        ''' </summary>
        Private erroCodeField As Integer
        
        Private firmNameField As String
        
        Private idField As String
        
        Private partnerField As String
        
        ''' <summary>
        ''' predictedTime, receivedTime and submittedTime repeat the completedTime arrangement of a
        ''' Date field plus a Boolean flag that the caller must keep in step.
        ''' </summary>
        Private predictedTimeField As Date
        
        Private predictedTimeFieldSpecified As Boolean
        
        Private receivedTimeField As Date
        
        Private receivedTimeFieldSpecified As Boolean
        
        ''' <summary>
        ''' status is an enum, a value type with no empty state, so statusFieldSpecified alone
        ''' decides whether a status element appears.
        ''' </summary>
        Private statusField As jobStatusType
        
        Private statusFieldSpecified As Boolean
        
        Private submittedTimeField As Date
        
        Private submittedTimeFieldSpecified As Boolean
        
        Private typeField As String
        
        Private userField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property clientId() As String
            Get
                ' Debugger stepping passes over these accessors because the class carries
                ' DebuggerStepThrough.
                Return Me.clientIdField
            End Get
            Set
                ' The field is written before the event fires, so a handler that reads clientId
                ' back sees the new value; there is no equality check, so assigning the same value
                ' again still raises the event.
                Me.clientIdField = value
                Me.RaisePropertyChanged("clientId")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property clientName() As String
            Get
                Return Me.clientNameField
            End Get
            Set
                Me.clientNameField = value
                Me.RaisePropertyChanged("clientName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property completedTime() As Date
            Get
                ' When completedTimeSpecified is False this returns whatever was last stored,
                ' which for a job read from XML without the element is Date's default value rather
                ' than service data.
                Return Me.completedTimeField
            End Get
            Set
                ' Assigning a time here leaves completedTimeSpecified unchanged, so unless the
                ' caller also sets that flag to True the new value is dropped from outgoing XML.
                Me.completedTimeField = value
                Me.RaisePropertyChanged("completedTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property completedTimeSpecified() As Boolean
            Get
                ' After deserialization this reports whether the completedTime element was
                ' present, which is the only way to tell an absent time from a real one equal to
                ' Date's default.
                Return Me.completedTimeFieldSpecified
            End Get
            Set
                ' The flag raises its own notification, separate from completedTime's, so a view
                ' bound to both receives two events when a caller sets the value and then the
                ' flag.
                Me.completedTimeFieldSpecified = value
                Me.RaisePropertyChanged("completedTimeSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property erroCode() As Integer
            Get
                Return Me.erroCodeField
            End Get
            Set
                Me.erroCodeField = value
                Me.RaisePropertyChanged("erroCode")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property firmName() As String
            Get
                Return Me.firmNameField
            End Get
            Set
                Me.firmNameField = value
                Me.RaisePropertyChanged("firmName")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=5)>  _
        Public Property id() As String
            Get
                ' Order fixes element sequence: job's elements run Order 0 through 12 in the
                ' sequence the properties are declared, with id sixth at Order 5; the Specified
                ' properties carry no Order because XmlIgnore keeps them out of the element list.
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=6)>  _
        Public Property partner() As String
            Get
                Return Me.partnerField
            End Get
            Set
                Me.partnerField = value
                Me.RaisePropertyChanged("partner")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)>  _
        Public Property predictedTime() As Date
            Get
                ' As with completedTime, check predictedTimeSpecified before trusting this value.
                Return Me.predictedTimeField
            End Get
            Set
                Me.predictedTimeField = value
                Me.RaisePropertyChanged("predictedTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property predictedTimeSpecified() As Boolean
            Get
                Return Me.predictedTimeFieldSpecified
            End Get
            Set
                Me.predictedTimeFieldSpecified = value
                Me.RaisePropertyChanged("predictedTimeSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=8)>  _
        Public Property receivedTime() As Date
            Get
                Return Me.receivedTimeField
            End Get
            Set
                ' Assigning receivedTime does not set receivedTimeSpecified; both must be set for
                ' the time to reach the service.
                Me.receivedTimeField = value
                Me.RaisePropertyChanged("receivedTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property receivedTimeSpecified() As Boolean
            Get
                Return Me.receivedTimeFieldSpecified
            End Get
            Set
                Me.receivedTimeFieldSpecified = value
                Me.RaisePropertyChanged("receivedTimeSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=9)>  _
        Public Property status() As jobStatusType
            Get
                ' When statusSpecified is False this returns the field's current content, which
                ' for a never-assigned job is the enum's zero value.
                Return Me.statusField
            End Get
            Set
                Me.statusField = value
                Me.RaisePropertyChanged("status")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property statusSpecified() As Boolean
            Get
                Return Me.statusFieldSpecified
            End Get
            Set
                ' Setting this True on a job whose status was never assigned sends that zero
                ' value, since the flag alone decides inclusion.
                Me.statusFieldSpecified = value
                Me.RaisePropertyChanged("statusSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=10)>  _
        Public Property submittedTime() As Date
            Get
                ' submittedTime depends on submittedTimeSpecified in the same way; the four time
                ' pairs are independent of each other, so any subset of the four times can be
                ' sent.
                Return Me.submittedTimeField
            End Get
            Set
                Me.submittedTimeField = value
                Me.RaisePropertyChanged("submittedTime")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property submittedTimeSpecified() As Boolean
            Get
                Return Me.submittedTimeFieldSpecified
            End Get
            Set
                Me.submittedTimeFieldSpecified = value
                Me.RaisePropertyChanged("submittedTimeSpecified")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=11)>  _
        Public Property type() As String
            Get
                ' type is plain text; no value is checked against a list, so whatever string is
                ' assigned is sent as given.
                Return Me.typeField
            End Get
            Set
                ' The literal "type" must match the property name exactly for name-based bindings
                ' to refresh, so renaming a property means editing its literal too.
                Me.typeField = value
                Me.RaisePropertyChanged("type")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=12)>  _
        Public Property user() As String
            Get
                Return Me.userField
            End Get
            Set
                Me.userField = value
                Me.RaisePropertyChanged("user")
            End Set
        End Property
        
        ''' <summary>
        ''' Each root class declares its own event to satisfy INotifyPropertyChanged; with no
        ''' handlers attached, RaiseEvent does nothing, so setters on unbound objects only store the
        ''' value.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        ''' <summary>
        ''' Protected so derived classes can notify through this event; each call allocates new
        ''' event arguments carrying only the name, so handlers read the property back to get the
        ''' value.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Handlers run synchronously before the setter returns, so a handler that throws
            ' passes the exception to the code that made the assignment, after the field has
            ' already changed.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class completedDocumentBundle
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' completedDocumentBundle has its own clientId and id fields; nothing in these classes
        ''' links a bundle to a job object beyond values a caller may compare.
        ''' </summary>
        Private clientIdField As String
        
        ''' <summary>
        ''' The property is written [date] because Date is a Visual Basic keyword; the XML element
        ''' and the notification name are both plain lowercase date.
        ''' </summary>
        Private dateField As Date
        
        Private dateFieldSpecified As Boolean
        
        ''' <summary>
        ''' These bytes travel as base64 text because the element is marked base64Binary; for
        ''' example, the three bytes 1, 2, 3 are written as AQID.
        ''' </summary>
        Private documentField() As Byte
        
        Private idField As String
        
        ''' <summary>
        ''' tokensUsed has no Specified flag, so it is always written and reads 0 when the element
        ''' was absent or never assigned.
        ''' </summary>
        Private tokensUsedField As Integer
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property [date]() As Date
            Get
                Return Me.dateField
            End Get
            Set
                ' Setting the date leaves dateSpecified as it was; without that flag set True, the
                ' date is not sent.
                Me.dateField = value
                Me.RaisePropertyChanged("date")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=2)>  _
        Public Property document() As Byte()
            Get
                ' Returns the held array itself, so changing its bytes alters this bundle without
                ' raising PropertyChanged; only assigning a whole new array notifies.
                Return Me.documentField
            End Get
            Set
                ' A Nothing array is accepted, and the document element is then left out of the
                ' XML.
                Me.documentField = value
                Me.RaisePropertyChanged("document")
            End Set
        End Property
        
        '''<remarks/>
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
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property tokensUsed() As Integer
            Get
                Return Me.tokensUsedField
            End Get
            Set
                Me.tokensUsedField = value
                Me.RaisePropertyChanged("tokensUsed")
            End Set
        End Property
        
        ''' <summary>
        ''' Independent of every other class's event; a handler must be attached to each object it
        ''' wants to watch.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class client
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Order fixes the XML sequence as id, lname, mname, fname, so the last name precedes the
        ''' first name on the wire.
        ''' </summary>
        Private idField As String
        
        Private lnameField As String
        
        Private mnameField As String
        
        Private fnameField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property id() As String
            Get
                Return Me.idField
            End Get
            Set
                Me.idField = value
                Me.RaisePropertyChanged("id")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property lname() As String
            Get
                Return Me.lnameField
            End Get
            Set
                Me.lnameField = value
                Me.RaisePropertyChanged("lname")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property mname() As String
            Get
                Return Me.mnameField
            End Get
            Set
                Me.mnameField = value
                Me.RaisePropertyChanged("mname")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property fname() As String
            Get
                ' Any of the three name parts may be Nothing, in which case its element is
                ' omitted; nothing here joins the parts into one name.
                Return Me.fnameField
            End Get
            Set
                Me.fnameField = value
                Me.RaisePropertyChanged("fname")
            End Set
        End Property
        
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class usageReportBundle
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' Same base64 byte payload as completedDocumentBundle.document, but here it is element
        ''' Order 0, ahead of id.
        ''' </summary>
        Private documentField() As Byte
        
        Private idField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="base64Binary", Order:=0)>  _
        Public Property document() As Byte()
            Get
                ' Returns the held array directly, as in completedDocumentBundle, so a caller that
                ' needs an independent copy must clone it.
                Return Me.documentField
            End Get
            Set
                Me.documentField = value
                Me.RaisePropertyChanged("document")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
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
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/"),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(markJobDownloadedRsp)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(isClientRegisteredRsp)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(unregisterClientRsp)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(updateClientRsp)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(tokenInventoryRsp)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(jobStatusQueryRsp)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(submitJobRsp)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(downloadResultRsp)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(registerClientRsp)),  _
     System.Xml.Serialization.XmlIncludeAttribute(GetType(usageReportRsp))>  _
    Partial Public Class queryResponse
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged
        
        ''' <summary>
        ''' The XmlInclude list on this class names all ten response subclasses, so a value typed as
        ''' queryResponse can be written and read as any of them through xsi:type; a new response
        ''' subclass must be added there to be recognised that way.
        ''' </summary>
        Private errorField As Boolean
        
        ''' <summary>
        ''' errorCode has no Specified flag, so it is always written and reads 0 whenever it was
        ''' never assigned.
        ''' </summary>
        Private errorCodeField As Integer
        
        ''' <summary>
        ''' errorDetails and errorSummary are free text; a Nothing string omits its element, so
        ''' either may be missing even when error is True.
        ''' </summary>
        Private errorDetailsField As String
        
        Private errorSummaryField As String
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property [error]() As Boolean
            Get
                ' Bracketed because Error is a Visual Basic keyword; the element and the
                ' notification name are both plain error.
                Return Me.errorField
            End Get
            Set
                Me.errorField = value
                Me.RaisePropertyChanged("error")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property errorCode() As Integer
            Get
                Return Me.errorCodeField
            End Get
            Set
                Me.errorCodeField = value
                Me.RaisePropertyChanged("errorCode")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property errorDetails() As String
            Get
                Return Me.errorDetailsField
            End Get
            Set
                Me.errorDetailsField = value
                Me.RaisePropertyChanged("errorDetails")
            End Set
        End Property
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property errorSummary() As String
            Get
                Return Me.errorSummaryField
            End Get
            Set
                Me.errorSummaryField = value
                Me.RaisePropertyChanged("errorSummary")
            End Set
        End Property
        
        ''' <summary>
        ''' Derived response classes add no event; their setters call this class's Protected
        ''' RaisePropertyChanged, so base and derived property changes all arrive through this one
        ''' event.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
        
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class markJobDownloadedRsp
        Inherits queryResponse
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class isClientRegisteredRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Defaults to False, so a response read without a clientRegistered element looks the same
        ''' as one reporting an unregistered client.
        ''' </summary>
        Private clientRegisteredField As Boolean
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property clientRegistered() As Boolean
            Get
                Return Me.clientRegisteredField
            End Get
            Set
                Me.clientRegisteredField = value
                Me.RaisePropertyChanged("clientRegistered")
            End Set
        End Property
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class unregisterClientRsp
        Inherits queryResponse
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class updateClientRsp
        Inherits queryResponse
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class tokenInventoryRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' A Nothing value omits the tokenInventory element, so a caller should check for Nothing
        ''' before use; no code here ties the error fields to this payload.
        ''' </summary>
        Private tokenInventoryField As tokenInventory
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property tokenInventory() As tokenInventory
            Get
                Return Me.tokenInventoryField
            End Get
            Set
                Me.tokenInventoryField = value
                Me.RaisePropertyChanged("tokenInventory")
            End Set
        End Property
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class jobStatusQueryRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Applied with XmlElement rather than XmlArray, so there is no wrapper: each job becomes
        ''' its own repeated jobs element directly inside the response.
        ''' </summary>
        Private jobsField() As job
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute("jobs", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=true, Order:=0)>  _
        Public Property jobs() As job()
            Get
                ' IsNullable true writes a Nothing entry as a jobs element marked xsi:nil instead
                ' of skipping it; the getter returns the array itself, so replacing an entry
                ' raises no notification.
                Return Me.jobsField
            End Get
            Set
                ' Assigning a new array raises one notification for jobs; the job objects inside
                ' keep their own PropertyChanged events, which this response does not forward.
                Me.jobsField = value
                Me.RaisePropertyChanged("jobs")
            End Set
        End Property
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class submitJobRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' A single job, of the same class jobStatusQueryRsp returns in an array, so both responses
        ''' yield job objects with identical fields.
        ''' </summary>
        Private jobField As job
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property job() As job
            Get
                Return Me.jobField
            End Get
            Set
                Me.jobField = value
                Me.RaisePropertyChanged("job")
            End Set
        End Property
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class downloadResultRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Holds the result bundle; a Nothing value omits the element, and changes inside the
        ''' bundle are notified on the bundle, not on this response.
        ''' </summary>
        Private completedJobField As completedDocumentBundle
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property completedJob() As completedDocumentBundle
            Get
                Return Me.completedJobField
            End Get
            Set
                Me.completedJobField = value
                Me.RaisePropertyChanged("completedJob")
            End Set
        End Property
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class registerClientRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Notifies only when the whole client record is replaced; edits to the client's name
        ''' fields raise events on the client object instead.
        ''' </summary>
        Private clientField As client
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property client() As client
            Get
                Return Me.clientField
            End Get
            Set
                Me.clientField = value
                Me.RaisePropertyChanged("client")
            End Set
        End Property
        
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
     System.SerializableAttribute,  _
     System.Diagnostics.DebuggerStepThroughAttribute,  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
    Partial Public Class usageReportRsp
        Inherits queryResponse
        
        ''' <summary>
        ''' Holds the usage-report bundle; its document bytes are reached through
        ''' usageReport.document, whose getter hands back the held array.
        ''' </summary>
        Private usageReportField As usageReportBundle
        
        '''<remarks/>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property usageReport() As usageReportBundle
            Get
                Return Me.usageReportField
            End Get
            Set
                Me.usageReportField = value
                Me.RaisePropertyChanged("usageReport")
            End Set
        End Property
        
    End Class
    
    '''<remarks/>
    <System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced),  _
     System.ServiceModel.MessageContractAttribute(WrapperName:="getUsageReport", WrapperNamespace:="http://wsserver.primaryservices.dortemex.copanion.co"& _ 
        "m/", IsWrapped:=true)>  _
    Partial Public Class getUsageReport
        
        '''<remarks/>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="http://wsserver.primaryservices.dortemex.copanion.com/", Order:=0),  _
         System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
        Public reportOptions As reportOptions
        
        ''' <summary>
        ''' IsWrapped true places reportOptions inside a getUsageReport wrapper element; a
        ''' parameterless constructor lets the serializer create the message before filling that
        ''' body member.
        ''' </summary>
        Public Sub New()
            MyBase.New
        End Sub
        
        ''' <summary>
        ''' Stores the given reportOptions as is, with no check, so passing Nothing yields a message
        ''' whose body member is empty; reportOptions is a public field, so later assignments raise
        ''' no change notification.
        ''' </summary>
        Public Sub New(ByVal reportOptions As reportOptions)
            MyBase.New
            Me.reportOptions = reportOptions
        End Sub
    End Class
    
End Namespace
