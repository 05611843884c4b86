Option Strict On
Option Explicit On


Namespace clientservices
    
    ''' <summary>
    ''' Every member is a WCF request-reply operation, because none sets IsOneWay; callers wait for
    ''' the response. The messages are written by the XmlSerializer (set on the operation, where
    ''' Mono's WCF reads it), so the request and response types are read and written as their
    ''' XmlElement attributes say.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute()>  _
    Public Interface IBradalinClientService
        
        <System.ServiceModel.OperationContractAttribute(),  _
         System.ServiceModel.XmlSerializerFormatAttribute()>  _
        Function getBradalinBasicVehicleIdentificationData(ByVal bradalinBasicVehicleIdentificationDataRequest As getBradalinBasicVehicleIdentificationDataRequestType) As getBradalinBasicVehicleIdentificationDataResponseType
    End Interface
End Namespace
