Public Class ServerTimeTransferObject

  Implements ISecureTransferObject

  ''' <summary>
  ''' Nothing for a Date is MinValue with Unspecified kind, so an unset value reads back as
  ''' MinValue in UTC.
  ''' </summary>
  Private _value As Date = Nothing

  ''' <summary>
  ''' The local server time that is sent to the client
  ''' </summary>
  Public Property Value() As Date
    Get
      ' SpecifyKind only relabels the kind without shifting the clock, so a Local 10:00 is
      ' returned as 10:00 UTC.
      If _value.Kind <> DateTimeKind.Utc Then
        Return DateTime.SpecifyKind(_value, DateTimeKind.Utc)
      Else
        Return _value
      End If
    End Get
    Set(Value As Date)
      _value = Value
    End Set
  End Property

  ''' <summary>
  ''' The code used to validate the authenticity of the transfered data
  ''' </summary>
  Public Property ValidationCode As String Implements ISecureTransferObject.ValidationCode

  ''' <summary>
  ''' A human readable string that must be passed to the server to figure out the key to use for calculating the hashed message authentication code (HMAC)
  ''' </summary>
  Public Property Keyset As String Implements ISecureTransferObject.Keyset
End Class
