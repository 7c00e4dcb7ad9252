' Serializable data classes for a keyset, the property definitions it owns and the values stored
' against them, plus an exception type whose constructors only forward to Exception's. ApiKeyset
' holds ApiPropertyDefinition items, each carrying requirement flags, a default, a maximum length
' and a regular expression, and ApiSureKeyProperty links a value to a definition through
' FKPropertyDefinition.
Imports System.Collections.ObjectModel

<Serializable()>
Public Class InstallKeyException
  Inherits Exception

  Public Sub New()
    ' do nothing
  End Sub

  Public Sub New(message As String)
    MyBase.New(message)
    ' do nothing
  End Sub

  Public Sub New(message As String, innerException As Exception)
    MyBase.New(message, innerException)
    ' do nothing
  End Sub

  ''' <summary>
  ''' Serialization constructor, needed so the Serializable exception can be rebuilt when it is
  ''' deserialized.
  ''' </summary>
  Protected Sub New(info As Runtime.Serialization.SerializationInfo, context As Runtime.Serialization.StreamingContext)
    MyBase.New(info, context)
    ' do nothing
  End Sub
End Class

<Serializable()>
Public Class ApiKeyset

  Private _propertyDefinitions As Collection(Of ApiPropertyDefinition)

  Public Sub New()
    ' The collection is created here and can only be set privately, so PropertyDefinitions is
    ' never Nothing after construction, and callers fill the existing collection rather than
    ' replacing it.
    Me.PropertyDefinitions = New Collection(Of ApiPropertyDefinition)()
  End Sub

  Public Property PKKeyset As Int32
  Public Property Name As String

  Public Property PropertyDefinitions As Collection(Of ApiPropertyDefinition)
    Get
      Return _propertyDefinitions
    End Get
    Private Set(value As Collection(Of ApiPropertyDefinition))
      _propertyDefinitions = value
    End Set
  End Property
End Class

<Serializable()>
Public Class ApiSureKeyProperty
  Public Property PKSureKeyProperty As Int32
  Public Property FKPropertyDefinition As Int32
  Public Property Value As String
End Class

<Serializable()>
Public Class ApiPropertyDefinition
  ' Public Properties
  Public Property PKPropertyDefinition As Int32
  Public Property GroupingName As String
  Public Property Name As String
  Public Property IsRequired As Boolean
  Public Property IsValueRequired As Boolean
  Public Property DefaultValue As String
  Public Property MaximumLength As Int32
  Public Property RegExpression As String
  Public Property LabelText As String
  Public Property RegExFailureText As String
End Class
