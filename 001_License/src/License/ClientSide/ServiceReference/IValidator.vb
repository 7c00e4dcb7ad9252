Imports License.Common

Namespace License.ClientSide.ServiceReference
    ''' <summary>
    ''' WCF service contract for the licence validator; its ConfigurationName is the contract name
    ''' that a client endpoint in the application configuration must use.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ServiceModel.ServiceContractAttribute(ConfigurationName:="ServiceReference.IValidator")> _
    Public Interface IValidator

        ''' <summary>
        ''' A single request-reply operation whose Action and ReplyAction URIs must match the
        ''' server's contract exactly.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="http://tempuri.org/IValidator/Validate", ReplyAction:="http://tempuri.org/IValidator/ValidateResponse")> _
        Function Validate(ByVal request As License.Common.ValidatorRequest) As License.Common.ValidatorResponse
    End Interface
End Namespace
