' Declares the seven job states that XML serialization reads and writes by member name; Option
' Explicit requires each variable to be declared.
Option Explicit On


Namespace DorteMex
''' <summary>
''' XmlTypeAttribute places the enum in the given XML namespace, so a value serializes as its member
''' name, such as Submitted.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.7.2612.0"),  _
 System.SerializableAttribute(),  _
 System.Xml.Serialization.XmlTypeAttribute(Namespace:="http://wsserver.primaryservices.dortemex.copanion.com/")>  _
Public Enum jobStatusType
    
    '''<remarks/>
    NotSubmitted
    
    '''<remarks/>
    ValidationPending
    
    '''<remarks/>
    Submitted
    
    '''<remarks/>
    Completed
    
    '''<remarks/>
    DownloadStarted
    
    '''<remarks/>
    Cancelled
    
    '''<remarks/>
    Failed
End Enum
End Namespace
