' Stand-in for the licence server, which is not here. It hosts the licence library's own two WCF
' contracts (IValidator, IApiProcessor) over BasicHttpBinding and REFUSES every request: it never
' validates a key, never hands out a surety and never answers Ok.
Imports System.ServiceModel
Imports License.ClientSide.ServiceReference
Imports License.ClientSide.ServiceReferenceApi
Imports License.Common

Public Module LicenceServerHost

    Public Const DefaultAddress As String = "http://127.0.0.1:8733/LicenceServer/"

    ''' <summary>
    ''' Serves until the process is stopped, at the base address given as the first argument.
    ''' </summary>
    Public Sub Main(args As String())
        Dim baseAddress As New Uri(If(args.Length > 0, args(0), DefaultAddress))
        Using host As ServiceHost = Start(baseAddress)
            Console.WriteLine("Licence server stand-in refusing every request at {0}Validator and {0}Api", baseAddress)
            Threading.Thread.Sleep(Threading.Timeout.Infinite)
        End Using
    End Sub

    ''' <summary>
    ''' Opens the validator at baseAddress + "Validator" and the API at baseAddress + "Api".
    ''' </summary>
    Public Function Start(baseAddress As Uri) As ServiceHost
        Dim host As New ServiceHost(GetType(RefusingLicenceServer), baseAddress)
        host.AddServiceEndpoint(GetType(IValidator), New BasicHttpBinding(), "Validator")
        host.AddServiceEndpoint(GetType(IApiProcessor), New BasicHttpBinding(), "Api")
        host.Open()
        Return host
    End Function

End Module

Public Class RefusingLicenceServer
    Implements IValidator, IApiProcessor

    ''' <summary>
    ''' A key to validate is answered as invalid, a usage release as a surety it cannot decipher
    ''' (it knows no keyset's password), anything else as an incomplete request.
    ''' </summary>
    Public Function Validate(request As ValidatorRequest) As ValidatorResponse Implements IValidator.Validate
        Console.WriteLine("Validator request {0}: refused", request.RequestName)
        Dim response As New ValidatorResponse With {.ResponseName = request.RequestName}
        Select Case request.RequestName
            Case "Validate"
                response.ResponseResult = EnumValidateAgainstServerResult.InvalidKey.ToString()
            Case "InvalidateUsage"
                response.ResponseResult = EnumInvalidateUsageAgainstServerResult.UndecipherableSuretyPresent.ToString()
            Case Else
                response.ResponseResult = EnumValidateAgainstServerResult.IncompleteRequest.ToString()
        End Select
        Return response
    End Function

    Public Function ApiProcess(request As ApiProcessorRequest) As ApiProcessorResponse Implements IApiProcessor.ApiProcess
        Console.WriteLine("API request {0}: refused", request.RequestName)
        Return New ApiProcessorResponse With {
            .ResponseName = request.RequestName,
            .ResponseResult = EnumApiResult.ApiError.ToString(),
            .ResponseContent = "the licence server stand-in refuses " & request.RequestName}
    End Function

End Class
