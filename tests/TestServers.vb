Imports System.Net
Imports System.ServiceModel
Imports License.ClientSide.ServiceReference
Imports License.ClientSide.ServiceReferenceApi

''' <summary>
''' A keyset of the tests' own making, the licence server stand-in on a free port, and a test
''' server that answers each request with the result a test sets (never Ok).
''' </summary>
Public Class TestServers
  Implements IDisposable

  ''' <summary>
  ''' Builds what the tests share: a keyset name, password and parameter, from which a factor and a
  ''' validation code are derived, plus two WCF hosts, each on its own free loopback port. One host
  ''' is the licence server; the other serves both the validator and the API contract from one
  ''' ScriptedServer instance, whose Result, Content and ResponseName a test sets and whose Requests
  ''' counts validator calls. Both hosts open in the constructor and close in Dispose, so they live
  ''' as long as the fixture.
  ''' </summary>
  Public Const KeysetName As String = "TestKeyset"
  Public Const Password As String = "test keyset password"
  Public Const Parameter As String = "0121045009911300007006010800"

  ''' <summary>
  ''' The factor is the parameter encrypted with the password and KeysetFactor's vector; the
  ''' validation code joins the salted SHA-512 hashes of the password and of the keyset name.
  ''' </summary>
  Public Shared ReadOnly Factor As String = New Crypter(Password, KeysetFactor.KeysetVector).Encrypt(Parameter)
  Public Shared ReadOnly ValidationCode As String = New Hasher(EnumHashSize.SHA512).ComputeHashWithSalt(Password) & New Hasher(EnumHashSize.SHA512).ComputeHashWithSalt(KeysetName)

  ''' <summary>
  ''' Each address gets a port the system reported free when the address was made, so no fixed port
  ''' is needed.
  ''' </summary>
  Public ReadOnly StandIn As Uri = FreeAddress()
  Public ReadOnly Scripted As Uri = FreeAddress()
  Public ReadOnly Answers As New ScriptedServer()
  Private ReadOnly _hosts As New List(Of ServiceHost)

  Public Sub New()
    _hosts.Add(LicenceServer.LicenceServerHost.Start(StandIn))
    ' Building a host from an object needs ScriptedServer's single-instance mode, and lets tests
    ' set and read its properties directly; the endpoints resolve relative to Scripted, as
    ' ".../LicenceServer/Validator" and ".../LicenceServer/Api".
    Dim host As New ServiceHost(Answers, Scripted)
    host.AddServiceEndpoint(GetType(IValidator), New BasicHttpBinding(), "Validator")
    host.AddServiceEndpoint(GetType(IApiProcessor), New BasicHttpBinding(), "Api")
    host.Open()
    _hosts.Add(host)
  End Sub

  Public Shared Function FreeAddress() As Uri
    ' Port 0 asks the system for a free port; the listener stops at once so the host can bind it,
    ' and the trailing slash lets relative names such as "Validator" append instead of replacing
    ' "LicenceServer".
    Dim listener As New Sockets.TcpListener(IPAddress.Loopback, 0)
    listener.Start()
    Dim port As Integer = DirectCast(listener.LocalEndpoint, IPEndPoint).Port
    listener.Stop()
    Return New Uri(String.Format("http://127.0.0.1:{0}/LicenceServer/", port))
  End Function

  Public Shared Function NewKey() As String
    ' Each call makes an install key for a new random Guid, so no two calls share a key.
    Return New KeysetFactor(Parameter).ConvertToInstallKey(Guid.NewGuid())
  End Function

  Public Sub Dispose() Implements IDisposable.Dispose
    For Each host In _hosts
      host.Close()
    Next
  End Sub

End Class

''' <summary>
''' Single instance mode lets the host take an existing object and makes every call share Requests
''' and the scripted properties.
''' </summary>
<ServiceBehavior(InstanceContextMode:=InstanceContextMode.Single)>
Public Class ScriptedServer
  Implements IValidator, IApiProcessor

  Public Property Result As String
  Public Property Content As String = "scripted refusal"
  Public Property ResponseName As String
  Public Property Requests As Integer

  Public Function Validate(request As ValidatorRequest) As ValidatorResponse Implements IValidator.Validate
    ' Only Validate counts; ApiProcess calls leave Requests unchanged.
    Requests += 1
    ' When ResponseName is unset, the request's own name is echoed back.
    Return New ValidatorResponse With {.ResponseName = If(ResponseName, request.RequestName), .ResponseResult = Result, .ResponseContent = Content}
  End Function

  Public Function ApiProcess(request As ApiProcessorRequest) As ApiProcessorResponse Implements IApiProcessor.ApiProcess
    Return New ApiProcessorResponse With {.ResponseName = If(ResponseName, request.RequestName), .ResponseResult = Result, .ResponseContent = Content}
  End Function

End Class

''' <summary>
''' This machine's name, as a caller's own identifier finder: the default finders need WMI and the
''' hidden strings, which are not here.
''' </summary>
Public Class MachineNameFinder
  Implements IIdentifierFinder

  Public ReadOnly Property Name As String Implements IIdentifierFinder.Name
    Get
      Return "MachineName"
    End Get
  End Property

  Public Function GetIdentifiers() As IList(Of InstallIdentifier) Implements IIdentifierFinder.GetIdentifiers
    ' Returns one identifier, named by Name and valued by this machine's name, so it is the same
    ' on every call on one machine.
    Return New List(Of InstallIdentifier) From {New InstallIdentifier(Name, Environment.MachineName)}
  End Function
End Class
