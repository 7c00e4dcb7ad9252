Imports License.Common

Namespace License.ClientSide.ServiceReferenceApi
    ''' <summary>
    ''' WCF service contract for the API endpoint that Api talks to, bound through the configuration
    ''' name ServiceReferenceApi.IApiProcessor.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ServiceReferenceApi.IApiProcessor")> _
    Public Interface IApiProcessor

        ''' <summary>
        ''' RequestContent holds the content that Api.ApiProcess serialized and signed, and the
        ''' reply's ResponseContent is checked and deserialized there with the same password.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IApiProcessor/ApiProcess", ReplyAction:="http://tempuri.org/IApiProcessor/ApiProcessResponse")> _
        Function ApiProcess(ByVal request As License.Common.ApiProcessorRequest) As License.Common.ApiProcessorResponse
    End Interface
End Namespace
