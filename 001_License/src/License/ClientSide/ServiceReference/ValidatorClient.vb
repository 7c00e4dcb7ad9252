' Generated WCF proxy for the IValidator contract. Each constructor only picks how ClientBase
' builds its channel, and Validate forwards the request through that channel and returns the
' server's response unchanged.
Imports License.Common

Namespace License.ClientSide.ServiceReference
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class ValidatorClient
        Inherits System.ServiceModel.ClientBase(Of License.ClientSide.ServiceReference.IValidator)
        Implements License.ClientSide.ServiceReference.IValidator


        ''' <summary>
        ''' Uses the client endpoint for IValidator from the application configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub


        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub


        ''' <summary>
        ''' Uses the named configuration endpoint, with its address replaced by remoteAddress.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub


        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub


        ''' <summary>
        ''' Needs no configuration file; TransferClient builds the proxy this way from its own
        ''' binding and address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Function Validate(ByVal request As License.Common.ValidatorRequest) As License.Common.ValidatorResponse Implements License.ClientSide.ServiceReference.IValidator.Validate
            Return MyBase.Channel.Validate(request)
        End Function
    End Class
End Namespace
