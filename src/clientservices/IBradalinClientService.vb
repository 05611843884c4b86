Option Strict On
Option Explicit On


Namespace clientservices
    
    ''' <summary>
    ''' Every member is a WCF request-reply operation, because none sets IsOneWay; callers wait for
    ''' the response.
    ''' </summary>
    <System.ServiceModel.ServiceContractAttribute()>  _
    Public Interface IBradalinClientService
        
        <System.ServiceModel.OperationContractAttribute()>  _
        Function getBradalinBasicVehicleIdentificationData(ByVal bradalinBasicVehicleIdentificationDataRequest As getBradalinBasicVehicleIdentificationDataRequestType) As getBradalinBasicVehicleIdentificationDataResponseType
    End Interface
End Namespace
