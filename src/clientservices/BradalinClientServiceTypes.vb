Option Strict Off
Option Explicit On


''' <summary>
''' Request sent to the service: XmlTypeAttribute puts the type in the service namespace, while
''' every field uses Form Unqualified, so its child elements are written without a namespace. Array
''' fields with XmlElementAttribute are serialized as repeated sibling elements of that name with no
''' wrapping element, and a Nothing array writes none.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class getBradalinBasicVehicleIdentificationDataRequestType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vehicleKey As vehicleKeyType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientLanguage As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("dataLanguagePriority", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public dataLanguagePriority() As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public externalIdType As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("clientParameterList", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientParameterList() As keyValueType
End Class

''' <summary>
''' Response filled in by XmlSerializer: fields whose elements are absent from the reply stay
''' Nothing, so responseStatus, vehicleData and each list can be Nothing after reading. Repeated
''' vehicleAndRescueSheetDataList, clientParameterList or vinData elements are collected into their
''' arrays in document order.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class getBradalinBasicVehicleIdentificationDataResponseType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public responseStatus As responseStatusType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vehicleData As vehicleDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("vehicleAndRescueSheetDataList", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vehicleAndRescueSheetDataList() As vehicleAndRescueSheetDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public externalIdType As String
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("clientParameterList", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public clientParameterList() As keyValueType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("vinData", Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public vinData() As vinDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public transactionProcessingData As transactionProcessingDataType
End Class

''' <summary>
''' Uses the XmlSerializer Specified pattern: requestReceivedTime is written only while
''' requestReceivedTimeSpecified is True, and on reading the flag is set True when the element is
''' present; the XmlIgnore flags never appear in the XML themselves. With a flag False, the Date
''' field keeps its default value (Date.MinValue) and is not sent, so setting a time without setting
''' its flag sends nothing.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://service.dorsario.example/")>  _
Public Class transactionProcessingDataType
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public requestReceivedTime As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public requestReceivedTimeSpecified As Boolean
    
    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public responseSentTime As Date
    
    '''<remarks/>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public responseSentTimeSpecified As Boolean
End Class
