' Declares the SOAP contract that a WCF client uses to reach the license service; each of its four
' operations sends one request message object and gets back one matching response object.
Imports System.Xml.Serialization

Namespace LicenseService
    
    ''' <summary>
    ''' ConfigurationName must match the contract name in the client's endpoint configuration, or no
    ''' endpoint settings are found for this contract.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"),  _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="LicenseService.LicenseServiceSoap")>  _
    Public Interface LicenseServiceSoap
        
        ''' <summary>
        ''' Action is the SOAP action sent with the request and must match what the server
        ''' dispatches on; ReplyAction "*" accepts a reply carrying any action.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/RefreshCompanyLicense", ReplyAction:="*")>  _
        Function RefreshCompanyLicense(ByVal request As RefreshCompanyLicenseRequest) As RefreshCompanyLicenseResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetNextNumber", ReplyAction:="*")>  _
        Function GetNextNumber(ByVal request As GetNextNumberRequest) As GetNextNumberResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/DeleteInServer", ReplyAction:="*")>  _
        Function DeleteInServer(ByVal request As DeleteInServerRequest) As DeleteInServerResponse
        
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/GetLatestGatewayVersion", ReplyAction:="*")>  _
        Function GetLatestGatewayVersion(ByVal request As GetLatestGatewayVersionRequest) As GetLatestGatewayVersionResponse
    End Interface
    
End Namespace
