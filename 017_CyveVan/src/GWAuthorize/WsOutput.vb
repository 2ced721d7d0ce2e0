' Holds the result of an authorization call as a data contract with two optional parts: a
' GWAuthData payload and a Status. The serializer fills the two data members through their
' property setters. Each setter raises PropertyChanged only when a different instance is assigned.
' Elements in the incoming message that this contract does not declare are kept in ExtensionData,
' so they can be written back out when the object is serialized again.
Namespace GWAuthorize

    <System.Serializable(),
     System.Diagnostics.DebuggerStepThroughAttribute(),
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.Runtime.Serialization", "4.0.0.0"),
     System.Runtime.Serialization.DataContractAttribute([Namespace]:="http://schemas.datacontract.org/2004/07/DorteMexAuthorize", Name:="WsOutput")>
    Public Class WsOutput
        Inherits Object
        Implements System.Runtime.Serialization.IExtensibleDataObject, System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Marked NonSerialized so that runtime binary serialization skips it. The data contract
        ''' serializer instead reaches it through the IExtensibleDataObject property.
        ''' </summary>
        <System.NonSerialized()>
        Private extensionDataField As System.Runtime.Serialization.ExtensionDataObject

        ''' <summary>
        ''' OptionalField lets binary deserialization accept streams that lack this field, leaving
        ''' it Nothing.
        ''' </summary>
        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private GWAuthDataField As GWAuthData

        <System.Runtime.Serialization.OptionalFieldAttribute()>
        Private StatusField As Status

        <Global.System.ComponentModel.BrowsableAttribute(False)>
        Public Property ExtensionData() As System.Runtime.Serialization.ExtensionDataObject Implements System.Runtime.Serialization.IExtensibleDataObject.ExtensionData
            Get
                Return Me.extensionDataField
            End Get
            Set(ByVal value As System.Runtime.Serialization.ExtensionDataObject)
                Me.extensionDataField = value
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property GWAuthData() As GWAuthData
            Get
                Return Me.GWAuthDataField
            End Get
            Set(ByVal value As GWAuthData)
                ' Comparison is by reference, so assigning the same instance again raises no
                ' event, while a distinct but equal object does raise one.
                If (Object.ReferenceEquals(Me.GWAuthDataField, value) <> True) Then
                    Me.GWAuthDataField = value
                    Me.RaisePropertyChanged("GWAuthData")
                End If
            End Set
        End Property

        <System.Runtime.Serialization.DataMemberAttribute()>
        Public Property Status() As Status
            Get
                Return Me.StatusField
            End Get
            Set(ByVal value As Status)
                ' Same rule as GWAuthData: reference identity decides, so reassigning the current
                ' Status instance is silent.
                If (Object.ReferenceEquals(Me.StatusField, value) <> True) Then
                    Me.StatusField = value
                    Me.RaisePropertyChanged("Status")
                End If
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' When no handler is attached, RaiseEvent does nothing, so setters are safe to call
            ' before anyone subscribes.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class
End Namespace
