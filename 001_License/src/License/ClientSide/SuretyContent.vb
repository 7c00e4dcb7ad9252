' Holds client-facing licence data taken from a Surety. The Friend constructor copies each value
' once, and every property has a private setter, so callers can read the values but not reassign
' them. The install key is converted through the KeysetFactor instead of being copied. The
' property list and bag are rebuilt as new collections, and a trial expiry is kept only for trial
' sureties.
Imports License.Common

Namespace License.ClientSide
Public Class SuretyContent

#Region "Fields"

  ''' <summary>
  ''' Stays Nothing unless the surety is a trial, which lets TrialExpires tell an unset expiry from
  ''' a stored one.
  ''' </summary>
  Private _trialExpires As Nullable(Of DateTime)
  Private _customerName As String
  Private _usageCount As Integer
  Private _usageIdentifier As String
  Private _violationLimit As Integer
  Private _sureKeyValue As String
  Private _properties As IList(Of SuretyProperty)
  Private _propertyBag As IDictionary(Of String, Object)
  Private _clientVersion As Version
  Private _serverVersion As Version
  Private _validatedDateUtc As Date
  Private _isTrial As Boolean

#End Region

#Region "Internal Methods"

  ''' <summary>
  ''' The surety must be non-null, and so must its Properties, PropertyBag, ClientVersion and
  ''' ServerVersion, because each one is dereferenced here.
  ''' </summary>
  Friend Sub New(ByVal surety As Surety, ByVal factor As KeysetFactor)

    ' store the customer name
    _customerName = surety.CustomerName

    ' store the usage count
    _usageCount = surety.UsageCount

    ' store the usage identifier
    _usageIdentifier = surety.UsageIdentifier

    ' convert the install key value
    _sureKeyValue = factor.ConvertToInstallKey( _
     surety.InstallGuid)

    ' store the violation limit
    _violationLimit = surety.ViolationLimit

    ' convert the properties
    _properties = New List(Of SuretyProperty)

    ' Building a new list means items later added to or removed from the surety's list do not
    ' appear here. Each element goes through a SuretyProperty constructor instead of being added
    ' directly.
    For Each [property] As SuretyProperty In surety.Properties
      _properties.Add(New SuretyProperty([property]))
    Next

    ' convert the properties
    _propertyBag = New Dictionary(Of String, Object)

    For Each pair As KeyValuePair(Of String, Object) In surety.PropertyBag
      ' Only the dictionary is new. The values are the same objects as in the surety's bag, so a
      ' mutable value is still shared with it.
      _propertyBag.Add(pair.Key, pair.Value)
    Next

    ' store the client version
    _clientVersion = New Version(surety.ClientVersion.ToString)

    ' store the server version
    _serverVersion = New Version(surety.ServerVersion.ToString)

    ' store the validated date
    _validatedDateUtc = surety.ValidatedDateUtc

    ' store teh trial indicator
    _isTrial = surety.IsTrial

    ' set the trial expiration date
    _trialExpires = Nothing
    ' A non-trial surety keeps no expiry, whatever TrialExpires the surety carries.
    If surety.IsTrial = True Then
      _trialExpires = surety.TrialExpires
    End If

  End Sub

#End Region

#Region "Properties"

  Public Property CustomerName As String
    Get
      Return _customerName
    End Get
    Private Set(ByVal value As String)
      _customerName = value
    End Set
  End Property

  Public Property UsageCount As Integer
    Get
      Return _usageCount
    End Get
    Private Set(ByVal value As Integer)
      _usageCount = value
    End Set
  End Property

  Public Property UsageIdentifier As String
    Get
      Return _usageIdentifier
    End Get
    Private Set(ByVal value As String)
      _usageIdentifier = value
    End Set
  End Property

  Public Property ViolationLimit As Integer
    Get
      Return _violationLimit
    End Get
    Private Set(ByVal value As Integer)
      _violationLimit = value
    End Set
  End Property

  Public Property SureKeyValue As String
    Get
      Return _sureKeyValue
    End Get
    Private Set(ByVal value As String)
      _sureKeyValue = value
    End Set
  End Property

  Public Property Properties As IList(Of SuretyProperty)
    Get
      Return _properties
    End Get
    Private Set(ByVal value As IList(Of SuretyProperty))
      _properties = value
    End Set
  End Property

  Public Property PropertyBag As IDictionary(Of String, Object)
    Get
      Return _propertyBag
    End Get
    Private Set(ByVal value As IDictionary(Of String, Object))
      _propertyBag = value
    End Set
  End Property

  Public Property ClientVersion As Version
    Get
      Return _clientVersion
    End Get
    Private Set(ByVal value As Version)
      _clientVersion = value
    End Set
  End Property

  Public Property ServerVersion As Version
    Get
      Return _serverVersion
    End Get
    Private Set(ByVal value As Version)
      _serverVersion = value
    End Set
  End Property

  Public Property ValidatedDateUtc As Date
    Get
      Return _validatedDateUtc
    End Get
    Private Set(ByVal value As Date)
      _validatedDateUtc = value
    End Set
  End Property

  Public Property IsTrial As Boolean
    Get
      Return _isTrial
    End Get
    Private Set(ByVal value As Boolean)
      _isTrial = value
    End Set
  End Property

  ''' <summary>
  ''' Non-trial content reports Date.MaxValue with its time part removed, so any real date compares
  ''' earlier. A stored trial expiry is also cut to its date, so a value of 17:30 on some day comes
  ''' back as midnight of that day.
  ''' </summary>
  Public ReadOnly Property TrialExpires As Date
    Get
      If (IsTrial = False) Then
        Return Date.MaxValue.Date
      Else
        ' Reached only when the surety reported IsTrial but its TrialExpires had no value; the
        ' getter throws rather than return a made-up date.
        If _trialExpires.HasValue = False Then
          Throw New InvalidOperationException( _
           "Trial expires date is not set on an active " & _
           "surety of type trial.")
        Else
          Return _trialExpires.Value.Date
        End If
      End If
    End Get
  End Property

#End Region

End Class
End Namespace
