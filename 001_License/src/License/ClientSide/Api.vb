Imports System.ServiceModel.Channels
Imports System.ServiceModel
Imports License.Common
Imports System.Collections.Generic
Imports License.ClientSide.ServiceReferenceApi
Imports System.Linq


Namespace License.ClientSide
Partial Public NotInheritable Class Api

    ''' <summary>
    ''' The binding and address are kept rather than a client, so each call to ApiProcess builds its
    ''' own ApiProcessorClient from them.
    ''' </summary>
    Private ApiBinding As Channels.Binding
    Private ApiEndpointAddress As EndpointAddress

    ''' <summary>
    ''' The credentials are stored as given; neither constructor checks them for Nothing or empty
    ''' values.
    ''' </summary>
    Private loginName As String
    Private Password As String
    Private apiKey As String

    ''' <summary>
    ''' Nothing means the server version has not been fetched yet; ServerVersion fills it on first
    ''' read.
    ''' </summary>
    Private _serverVersion As Version

    ''' <summary>
    ''' Creates a new instance of the Api class for communicating with a remote server.
    ''' </summary>
    ''' <param name="binding">The WCF binding</param>
    ''' <param name="endpointAddress">The ednpoint address.</param>
    ''' <param name="apiKey">The API Key</param>
    ''' <param name="loginName">The API Login name</param>
    ''' <param name="password">The API Password</param>
    Public Sub New(binding As Channels.Binding, endpointAddress As EndpointAddress, apiKey As String, loginName As String, password As String)
        Me.loginName = loginName
        Me.Password = password
        Me.apiKey = apiKey
        Me.ApiBinding = binding
        Me.ApiEndpointAddress = endpointAddress
        ' Starting at Nothing makes the first read of ServerVersion ask the server.
        _serverVersion = Nothing
    End Sub

    ''' <summary>
    ''' Creates a new instance of the Api class for communicating with a remote server over http(s).
    ''' </summary>
    ''' <param name="serviceUri">The endpoint address of the service</param>
    ''' <param name="apiKey">The API Key</param>
    ''' <param name="loginName">The API Login name</param>
    ''' <param name="password">The API Password</param>
    Public Sub New(serviceUri As Uri, apiKey As String, loginName As String, password As String)

        Me.loginName = loginName
        Me.Password = password
        Me.apiKey = apiKey

        ' A default BasicHttpBinding is used as is for any scheme other than https.
        Dim binding As New BasicHttpBinding

        ' Only an https scheme turns on transport security, and the scheme is lowercased first, so
        ' "HTTPS" also matches.
        If serviceUri.Scheme.ToLowerInvariant() = "https" Then
            binding.Security.Mode = BasicHttpSecurityMode.Transport
            ' The server is authenticated by TLS, but no HTTP-level client credential is sent.
            binding.Security.Transport.ClientCredentialType = HttpClientCredentialType.None
        End If

        Me.ApiBinding = binding
        Me.ApiEndpointAddress = New EndpointAddress(serviceUri)
        _serverVersion = Nothing
    End Sub


    ''' <summary>
    ''' Returns the response only when the result is Ok. Every other outcome throws
    ''' InstallKeyException, so callers never receive a failed response.
    ''' </summary>
    Private Function ApiProcess(request As ApiProcessorRequest) As ApiProcessorResponse
        ' A new client is made for each call, and the Using block disposes it even when the call
        ' throws.
        Dim client As New ApiProcessorClient(Me.ApiBinding, Me.ApiEndpointAddress)

        Dim processorResponse As ApiProcessorResponse

        Using client
            processorResponse = client.ApiProcess(request)
        End Using

        ' The response must echo the request name. For example, a "ReadKeysets" request has to
        ' come back as "ReadKeysets", or the response is rejected before its result is read.
        If (processorResponse.ResponseName <> request.RequestName) Then
            Throw New InstallKeyException("The request name does not match the response name.  This is likely an error with the server.")
        End If

        ' The result arrives as text and is parsed by member name. A name that is not a member
        ' makes Enum.Parse throw ArgumentException. A numeric string that matches no member still
        ' parses and lands in Case Else.
        Dim result As EnumApiResult = DirectCast([Enum].Parse(GetType(EnumApiResult), processorResponse.ResponseResult), EnumApiResult)

        Select Case result
            Case EnumApiResult.Failed
                Throw New InstallKeyException("The API has returned a generic type system error.  This is likely an error with the server.")
            Case EnumApiResult.ApiError
                ' For ApiError, the server's detail text from ResponseContent is appended to the
                ' message.
                Throw New InstallKeyException("The API has returned a specific API error.  Error Content: " + processorResponse.ResponseContent)
            Case EnumApiResult.Ok
                Return processorResponse
            Case Else
                Throw New InstallKeyException("The API has returned an unprocessable result.  Result: " + processorResponse.ResponseResult)
        End Select

    End Function

    Public ReadOnly Property ServerVersion As Version
        Get
            If IsNothing(_serverVersion) Then
                ' An empty VersionContent is sent, and the server fills in Version.
                Dim vc As VersionContent = ApiProcess(Of VersionContent)("Version", New VersionContent)
                ' If the server returns no Version, the cache stays Nothing and the next read asks
                ' again.
                _serverVersion = vc.Version
            End If

            Return _serverVersion
        End Get
    End Property

    ''' <summary>
    ''' Reads a KeySet with a specified primary key.
    ''' </summary>
    ''' <param name="pkKeyset">The primary key of the KeySet</param>
    ''' <returns>Returns the <see cref="ApiKeyset">ApiKeyset</see> if found. Returns Nothing if not found.</returns>
    Public Function ReadKeyset(pkKeyset As Integer) As ApiKeyset
        ' This is a primary-key lookup: one Equal filter with Limit 1 and properties included, so
        ' at most one keyset comes back.
        Dim content As New ReadKeysetsContent
        content.Filters.Add(New KeysetFilter(EnumServerKeysetField.PKKeyset, EnumServerFilterType.Equals, pkKeyset))
        content.Skip = 0
        content.Limit = 1
        content.ReturnProperties = True

        content = ApiProcess(Of ReadKeysetsContent)("ReadKeysets", content)

        ' An empty result means not found and is returned as Nothing rather than thrown.
        If content.Keysets.Count = 0 Then
            Return Nothing
        Else
            Return content.Keysets.Item(0)
        End If
    End Function

    ''' <summary>
    ''' Reads a KeySet with a specified name.
    ''' </summary>
    ''' <param name="keysetName">The name of the KeySet</param>
    ''' <returns>Returns the <see cref="ApiKeyset">ApiKeyset</see> if found. Returns Nothing if not found.</returns>
    Public Function ReadKeyset(keysetName As String) As ApiKeyset
        Dim content As New ReadKeysetsContent
        ' If several keysets match the name, only the first one the server returns is used.
        content.Filters.Add(New KeysetFilter(EnumServerKeysetField.Name, EnumServerFilterType.Equals, keysetName))
        content.Skip = 0
        content.Limit = 1
        content.ReturnProperties = True

        content = ApiProcess(Of ReadKeysetsContent)("ReadKeysets", content)

        If content.Keysets.Count = 0 Then
            Return Nothing
        Else
            Return content.Keysets.Item(0)
        End If
    End Function

    ''' <summary>
    ''' Reads KeySets based on the specified criteria. 
    ''' </summary>
    ''' <param name="filter">A <see cref="KeysetFilter">KeysetFilter</see> to filter the results.</param>
    ''' <param name="sort">A <see cref="KeysetSort">KeysetSort</see> to sort the results.</param>
    ''' <param name="skip">The record index to begin the results. Used for pagination.</param>
    ''' <param name="limit">The maximum number of records to be returned. Used for pagination.</param>
    ''' <returns>A <see cref="IList(Of <ApiKeyset>)">List</see> of <see cref="ApiKeyset">ApiKeyset</see>.</returns>
    Public Function ReadKeysets(filter As KeysetFilter, sort As KeysetSort, skip As Integer, limit As Integer) As IList(Of ApiKeyset)
        ' A Nothing filter or sort becomes an empty list, so the read runs unfiltered or unsorted
        ' instead of failing.
        Dim filters As New List(Of KeysetFilter)

        If Not IsNothing(filter) Then
            filters.Add(filter)
        End If

        Dim sorts As New List(Of KeysetSort)

        If Not IsNothing(sort) Then
            sorts.Add(sort)
        End If

        Return ReadKeysets(filters, sorts, skip, limit)
    End Function

    ''' <summary>
    ''' Reads KeySets based on the specified criteria. 
    ''' </summary>
    ''' <param name="filters">A <see cref="IEnumerable(Of <KeysetFilter>)">IEnumerable</see> of <see cref="KeysetFilter">KeysetFilter</see> to filter the results.</param>
    ''' <param name="sorts">A <see cref="IEnumerable(Of <KeysetSort>)">IEnumerable</see> of <see cref="KeysetSort">KeysetSort</see> to sort the results.</param>
    ''' <param name="skip">The record index to begin the results. Used for pagination.</param>
    ''' <param name="limit">The maximum number of records to be returned. Used for pagination.</param>
    ''' <returns>A <see cref="IList(Of <ApiKeyset>)">List</see> of <see cref="ApiKeyset">ApiKeyset</see>.</returns>
    Public Function ReadKeysets(filters As IEnumerable(Of KeysetFilter), sorts As IEnumerable(Of KeysetSort), skip As Integer, limit As Integer) As IList(Of ApiKeyset)
        Dim content As New ReadKeysetsContent

        If Not IsNothing(filters) Then
            For Each f As KeysetFilter In filters
                ' Filters with FilterType None are dropped without notice. A filter that fails
                ' validation throws before anything is sent, even though it was already added.
                If f.FilterType <> EnumServerFilterType.None Then
                    content.Filters.Add(f)
                    ValidateKeysetFilter(f)
                End If
            Next
        End If

        If Not IsNothing(sorts) Then
            For Each s As KeysetSort In sorts
                content.Sorts.Add(s)
            Next
        End If

        ' Skip and limit are passed as given; any bounds are decided by the server.
        content.Skip = skip
        content.Limit = limit

        content = ApiProcess(Of ReadKeysetsContent)("ReadKeysets", content)

        Return content.Keysets
    End Function

    ' Private helper method to perform validation of keyset filters before sending them to the server
    ' Raises exception on any validation failures
    Private Sub ValidateKeysetFilter(f As KeysetFilter)
        ' The rules are: PKKeyset takes an Integer value with Equals or NotEquals only, and
        ' Name takes a String with any filter type. Any other field throws
        ' NotImplementedException. FilterValue must not be Nothing, because GetType is called on
        ' it.
        Select Case f.FilterOn
            Case EnumServerKeysetField.PKKeyset
                ' The runtime type must be exactly Integer, so a Long or Short holding the same
                ' number is rejected.
                If (f.FilterValue.GetType() IsNot GetType(Integer)) Then
                    Throw New InstallKeyException("Incorrect Filter Value Type specified for filter on " & f.FilterOn.ToString())
                Else
                    Select Case f.FilterType
                        Case EnumServerFilterType.Equals, EnumServerFilterType.NotEquals
                            ' ok
                        Case Else
                            Throw New InstallKeyException("Invalid filter of type " & f.FilterType.ToString & " for filter on " & f.FilterOn.ToString())
                    End Select
                End If

            Case EnumServerKeysetField.Name
                If (f.FilterValue.GetType() IsNot GetType(String)) Then
                    Throw New InstallKeyException("Incorrect Filter Value Type specified for filter on " & f.FilterOn.ToString())
                End If

            Case Else
                Throw New NotImplementedException()
        End Select
    End Sub

    ''' <summary>
    ''' Reads KeySets count based on the specified criteria.
    ''' </summary>
    ''' <param name="filter">A <see cref="KeysetFilter">KeysetFilter</see> to filter the results.</param>
    ''' <returns>The count of entries</returns>
    Public Function ReadKeysetsCount(filter As KeysetFilter) As Integer
        Dim filters As New List(Of KeysetFilter)

        If Not IsNothing(filter) Then
            filters.Add(filter)
        End If

        Return ReadKeysetsCount(filters)
    End Function

    ''' <summary>
    ''' Reads KeySets count based on the specified criteria.
    ''' </summary>
    ''' <param name="filters">A <see cref="IEnumerable(Of <KeysetFilter>)">IEnumerable</see> of <see cref="KeysetFilter">KeysetFilter</see> to filter the results.</param>
    ''' <returns>The count of entries</returns>
    Public Function ReadKeysetsCount(filters As IEnumerable(Of KeysetFilter)) As Integer
        Dim content As New ReadKeysetsCountContent

        ' Filters with FilterType None are skipped here too, so the count matches what ReadKeysets
        ' would read with the same filters.
        If Not IsNothing(filters) Then
            For Each f In filters
                If f.FilterType <> EnumServerFilterType.None Then
                    content.Filters.Add(f)
                End If
            Next
        End If

        content = ApiProcess(Of ReadKeysetsCountContent)("ReadKeysetsCount", content)

        Return content.Count
    End Function

    ''' <summary>
    ''' Creates a new SureKey.
    ''' </summary>
    ''' <param name="pkKeyset">The key set primary key.</param>
    ''' <param name="customerName">The customer name.</param>
    ''' <param name="violationLimit">The violation limit.</param>
    ''' <param name="trialExpiresDate">The trial expiration date.</param>
    ''' <param name="properties">The properties.</param>
    ''' <returns>The primary key of the newly created SureKey.</returns>
    Public Function CreateSureKey(pkKeyset As Integer, customerName As String, violationLimit As Integer, trialExpiresDate As DateTime?, properties As IEnumerable(Of ApiSureKeyProperty)) As Integer
        ' Only Nothing is rejected; an empty customer name is sent.
        If IsNothing(customerName) Then Throw New ArgumentNullException("customerName")
        ' violationLimit must be at least 1. Zero or a negative value throws before any server
        ' call.
        If violationLimit < 1 Then Throw New ArgumentException("violationLimit must be a positive integer value.", "violationLimit")

        Dim content As New CreateSureKeyContent
        content.PKKeyset = pkKeyset
        content.CustomerName = customerName
        content.ViolationLimit = violationLimit
        ' A Nothing date is sent unchanged; the update documentation treats Nothing as never
        ' expiring.
        content.TrialExpires = trialExpiresDate

        If Not IsNothing(properties) Then
            For Each p As ApiSureKeyProperty In properties
                content.Properties.Add(p)
            Next
        End If

        content = ApiProcess(Of CreateSureKeyContent)("CreateSureKey", content)

        ' The server returns the new primary key in the same content type.
        Return content.PKSureKey
    End Function

    ''' <summary>
    ''' Updates the IsRevoked status for a SureKey.
    ''' </summary>
    ''' <param name="pkSureKey">The SureKey primary key.</param>
    ''' <param name="isRevoked">True if the SureKey is revoked.</param>
    Public Sub UpdateSureKeyIsRevoked(pkSureKey As Integer, isRevoked As Boolean)
        ' The Boolean is passed as Object; UpdateType tells the server which field it replaces.
        UpdateSureKey(pkSureKey, EnumSureKeyUpdateType.IsRevoked, isRevoked)
    End Sub

    ''' <summary>
    ''' Updates the ViolationLimit for a SureKey.
    ''' </summary>
    ''' <param name="pkSureKey">The SureKey primary key.</param>
    ''' <param name="violationLimit">The new violation limit. Value must be positive integer.</param>
    Public Sub UpdateSureKeyViolationLimit(pkSureKey As Integer, violationLimit As Integer)
        UpdateSureKey(pkSureKey, EnumSureKeyUpdateType.ViolationLimit, violationLimit)
    End Sub

    ''' <summary>
    ''' Updates the TrialExpiresDate for a SureKey.
    ''' </summary>
    ''' <param name="pkSureKey">The SureKey primary key.</param>
    ''' <param name="trialExpiresDate">The new trial expiration date. Null indicates the product does not expire.</param>
    Public Sub UpdateSureKeyTrialExpiresDate(pkSureKey As Integer, trialExpiresDate As DateTime?)
        UpdateSureKey(pkSureKey, EnumSureKeyUpdateType.TrialExpires, trialExpiresDate)
    End Sub

    ''' <summary>
    ''' Updates the CustomerName for a SureKey.
    ''' </summary>
    ''' <param name="pkSureKey">The SureKey primary key.</param>
    ''' <param name="customerName">The new customer name. Value cannot be null.</param>
    Public Sub UpdateSureKeyCustomerName(pkSureKey As Integer, customerName As String)
        If IsNothing(customerName) Then Throw New ArgumentNullException("customerName")
        UpdateSureKey(pkSureKey, EnumSureKeyUpdateType.CustomerName, customerName)
    End Sub

    ''' <summary>
    ''' Each call changes one field. UpdateType selects the field, and Value carries the new value
    ''' typed by the wrapper that chose UpdateType.
    ''' </summary>
    Private Sub UpdateSureKey(pkSureKey As Integer, updateType As EnumSureKeyUpdateType, value As Object)
        Dim content As New UpdateSureKeyContent
        content.PKSureKey = pkSureKey
        content.UpdateType = updateType
        content.Value = value

        ApiProcess(Of UpdateSureKeyContent)("UpdateSureKey", content)
    End Sub

    ''' <summary>
    ''' Deletes a SureKey.
    ''' </summary>
    ''' <param name="pkSureKey">The SureKey primary key.</param>
    Public Sub DeleteSureKey(pkSureKey As Integer)
        ' Delete reuses UpdateSureKeyContent with only PKSureKey set; UpdateType and Value keep
        ' their defaults.
        Dim content As New UpdateSureKeyContent
        content.PKSureKey = pkSureKey

        ApiProcess(Of UpdateSureKeyContent)("DeleteSureKey", content)
    End Sub

    ''' <summary>
    ''' Updates a SureKey's SureKeyProperty value.
    ''' </summary>
    ''' <param name="pkSureKey">The SureKey primary key.</param>
    ''' <param name="pkSureKeyProperty">The SureKeyProperty primary key.</param>
    ''' <param name="value">The new property value.</param>
    Public Sub UpdateSureKeyProperty(pkSureKey As Integer, pkSureKeyProperty As Integer, value As String)
        Dim content As New UpdateSureKeyPropertyContent
        content.PKSureKey = pkSureKey
        content.PKSureKeyProperty = pkSureKeyProperty
        content.Value = value

        ApiProcess(Of UpdateSureKeyPropertyContent)("UpdateSureKeyProperty", content)
    End Sub

    ''' <summary>
    ''' Creates a new SureKeyProperty.
    ''' </summary>
    ''' <param name="pkSureKey">Primary key of SureKey to add property to.</param>
    ''' <param name="pkPropertyDefinition">Primary key of PropertyDefinition.</param>
    ''' <param name="value">The new property value. Cannot be null or zero length.</param>
    ''' <returns>The primary key of the newly created SureKeyProperty.</returns>
    Public Function CreateSureKeyProperty(pkSureKey As Integer, pkPropertyDefinition As Integer, value As String) As Integer
        ' Create sets PKPropertyDefinition and leaves PKSureKeyProperty unset; the server returns
        ' the new key in PKSureKeyProperty.
        Dim content As New UpdateSureKeyPropertyContent
        content.PKSureKey = pkSureKey
        content.PKPropertyDefinition = pkPropertyDefinition
        content.Value = value

        content = ApiProcess(Of UpdateSureKeyPropertyContent)("CreateSureKeyProperty", content)

        Return content.PKSureKeyProperty
    End Function

    ''' <summary>
    ''' Deletes a SureKey's SureKeyProperty.
    ''' </summary>
    ''' <param name="pkSureKey">The SureKey primary key.</param>
    ''' <param name="pkSureKeyProperty">The SureKeyProperty primary key.</param>
    Public Sub DeleteSureKeyProperty(pkSureKey As Integer, pkSureKeyProperty As Integer)
        ' The property is identified by both the SureKey key and the property key.
        Dim content As New UpdateSureKeyPropertyContent
        content.PKSureKey = pkSureKey
        content.PKSureKeyProperty = pkSureKeyProperty

        ApiProcess(Of UpdateSureKeyPropertyContent)("DeleteSureKeyProperty", content)
    End Sub

    ''' <summary>
    ''' Reads a SureKey with a specified primary key.
    ''' </summary>
    ''' <param name="pkSureKey">The primary key of the SureKey</param>
    ''' <returns>Returns the <see cref="ApiSureKey">ApiSureKey</see> if found. Returns Nothing (Null) if not found.</returns>
    Public Function ReadSureKey(pkSureKey As Integer) As ApiSureKey
        Dim content As New ReadSureKeysContent
        ' The lookup uses a single Equal filter on the primary key with Limit 1, so at most one
        ' SureKey is returned.
        content.Filters.Add(New SureKeyFilter(EnumServerSureKeyField.PKSureKey, EnumServerFilterType.Equals, pkSureKey))
        content.Skip = 0
        content.Limit = 1
        content.ReturnProperties = True

        content = ApiProcess(Of ReadSureKeysContent)("ReadSureKeys", content)

        If content.SureKeys.Count = 0 Then
            Return Nothing
        Else
            Return content.SureKeys.Item(0)
        End If
    End Function

    ''' <summary>
    ''' Reads SureKeys count based on the specified criteria.
    ''' </summary>
    ''' <param name="filter">A <see cref="SureKeyFilter">SureKeyFilter</see> to filter the results.</param>
    ''' <returns>The count of entries</returns>
    Public Function ReadSureKeysCount(filter As SureKeyFilter) As Integer
        Dim filters As New List(Of SureKeyFilter)

        If Not IsNothing(filter) Then
            filters.Add(filter)
        End If

        Return ReadSureKeysCount(filters)
    End Function

    ''' <summary>
    ''' Reads SureKeys count based on the specified criteria.
    ''' </summary>
    ''' <param name="filters">A <see cref="IEnumerable(Of <SureKeyFilter>)">IEnumerable</see> of <see cref="SureKeyFilter">SureKeyFilter</see> to filter the results.</param>
    ''' <returns>The count of entries</returns>
    Public Function ReadSureKeysCount(filters As IEnumerable(Of SureKeyFilter)) As Integer
        Dim content As New ReadSureKeysCountContent

        If Not IsNothing(filters) Then
            For Each f In filters
                If f.FilterType <> EnumServerFilterType.None Then
                    content.Filters.Add(f)
                End If
            Next
        End If

        content = ApiProcess(Of ReadSureKeysCountContent)("ReadSureKeysCount", content)

        Return content.Count
    End Function

    ''' <summary>
    ''' Reads SureKeys based on the specified criteria. 
    ''' </summary>
    ''' <param name="filter">A <see cref="SureKeyFilter">SureKeyFilter</see> to filter the results.</param>
    ''' <param name="sort">A <see cref="SureKeySort">SureKeySort</see> to sort the results.</param>
    ''' <param name="skip">The record index to begin the results. Used for pagination.</param>
    ''' <param name="limit">The maximum number of records to be returned. Used for pagination.</param>
    ''' <returns>A <see cref="IList(Of <ApiSureKey>)">List</see> of <see cref="ApiSureKey">ApiSureKey</see>.</returns>
    Public Function ReadSureKeys(filter As SureKeyFilter, sort As SureKeySort, skip As Integer, limit As Integer) As IList(Of ApiSureKey)
        Dim filters As New List(Of SureKeyFilter)

        If Not IsNothing(filter) Then
            filters.Add(filter)
        End If

        Dim sorts As New List(Of SureKeySort)

        If Not IsNothing(sort) Then
            sorts.Add(sort)
        End If

        Return ReadSureKeys(filters, sorts, skip, limit)
    End Function

    ''' <summary>
    ''' Reads SureKeys based on the specified criteria. 
    ''' </summary>
    ''' <param name="filters">A <see cref="IEnumerable(Of <SureKeyFilter>)">IEnumerable</see> of <see cref="SureKeyFilter">SureKeyFilter</see> to filter the results.</param>
    ''' <param name="sorts">A <see cref="IEnumerable(Of <SureKeySort>)">IEnumerable</see> of <see cref="SureKeySort">SureKeySort</see> to sort the results.</param>
    ''' <param name="skip">The record index to begin the results. Used for pagination.</param>
    ''' <param name="limit">The maximum number of records to be returned. Used for pagination.</param>
    ''' <returns>A <see cref="IList(Of <ApiSureKey>)">List</see> of <see cref="ApiSureKey">ApiSureKey</see>.</returns>
    Public Function ReadSureKeys(filters As IEnumerable(Of SureKeyFilter), sorts As IEnumerable(Of SureKeySort), skip As Integer, limit As Integer) As IList(Of ApiSureKey)
        Dim content As New ReadSureKeysContent

        If Not IsNothing(filters) Then
            For Each f In filters
                If f.FilterType <> EnumServerFilterType.None Then
                    ' Here validation runs before the filter is added; either way, a bad filter
                    ' throws before the request is sent.
                    ValidateSureKeyFilter(f)
                    content.Filters.Add(f)
                End If
            Next
        End If

        If Not IsNothing(sorts) Then
            For Each s In sorts
                content.Sorts.Add(s)
            Next
        End If

        content.Skip = skip
        content.Limit = limit

        content = ApiProcess(Of ReadSureKeysContent)("ReadSureKeys", content)

        Return content.SureKeys
    End Function

    ' Private helper method to perform validation of Surekey filters before sending them to the server
    ' Raises exceptions on any validation errors
    Private Sub ValidateSureKeyFilter(f As SureKeyFilter)
        ' Name fields take a String with any filter type. Key fields take an Integer with Equal or
        ' NotEqual only. FilterValue must not be Nothing.
        Select Case f.FilterOn
            Case EnumServerSureKeyField.KeysetName, EnumServerSureKeyField.CustomerName
                If (f.FilterValue.GetType() IsNot GetType(String)) Then
                    Throw New InstallKeyException("Incorrect Filter Value Type specified for filter on " & f.FilterOn.ToString())
                End If
            Case EnumServerSureKeyField.FKKeyset, EnumServerSureKeyField.PKSureKey
                If (f.FilterValue.GetType() IsNot GetType(Integer)) Then
                    Throw New InstallKeyException("Incorrect Filter Value Type specified for filter on " & f.FilterOn.ToString())
                Else
                    Select Case f.FilterType
                        Case EnumServerFilterType.Equals, EnumServerFilterType.NotEquals
                            ' ok
                        Case Else
                            Throw New InstallKeyException("Invalid filter of type " & f.FilterType.ToString & " for filter on " & f.FilterOn.ToString())
                    End Select
                End If
            ' Any other field, including ones added to the enum later, throws
            ' NotImplementedException.
            Case Else
                Throw New NotImplementedException()
        End Select
    End Sub


End Class
End Namespace
