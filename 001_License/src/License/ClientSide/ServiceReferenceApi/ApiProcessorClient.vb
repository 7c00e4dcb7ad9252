' Generated WCF proxy for the IApiProcessor contract. The constructors only choose how ClientBase
' sets up its channel, and ApiProcess passes an ApiProcessorRequest through that channel and
' returns the server's ApiProcessorResponse unchanged.
Imports License.Common

Namespace License.ClientSide.ServiceReferenceApi
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.Diagnostics.DebuggerStepThroughAttribute()> _
    Public Class ApiProcessorClient
        Inherits System.ServiceModel.ClientBase(Of License.ClientSide.ServiceReferenceApi.IApiProcessor)
        Implements License.ClientSide.ServiceReferenceApi.IApiProcessor


        ''' <summary>
        ''' Takes the IApiProcessor client endpoint from the application configuration.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub


        ''' <summary>
        ''' Uses the configuration endpoint element with this name.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub


        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub


        ''' <summary>
        ''' Uses the named configuration endpoint, but sends to remoteAddress instead of the
        ''' configured address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub


        ''' <summary>
        ''' The binding and address are given directly, so no configuration entry is needed.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        Public Function ApiProcess(ByVal request As License.Common.ApiProcessorRequest) As License.Common.ApiProcessorResponse Implements License.ClientSide.ServiceReferenceApi.IApiProcessor.ApiProcess
            Return MyBase.Channel.ApiProcess(request)
        End Function
    End Class
End Namespace
