' SuretyProperty is a single named string value with a group name and a declared type. Surety
' keeps a list of these and clones them one by one through the copy constructor.
Imports License.Common.Cryptography

Public Class SuretyProperty
	''' <summary>
	''' Sets every string to empty and the type to String, so a new instance has no null fields.
	''' </summary>
	Public Sub New()
		Me.GroupName = String.Empty
		Me.Name = String.Empty
		Me.Value = String.Empty
		Me.PropertyType = EnumSuretyPropertyType.String
	End Sub

	''' <summary>
	''' Copies all four fields. Because they are strings and an enum value, the copy shares no
	''' mutable state with the source.
	''' </summary>
	Public Sub New(sourceProperty As SuretyProperty)
		If sourceProperty Is Nothing Then
			Throw New ArgumentNullException("sourceProperty")
		End If
		Me.GroupName = sourceProperty.GroupName
		Me.Name = sourceProperty.Name
		Me.Value = sourceProperty.Value
		Me.PropertyType = sourceProperty.PropertyType
	End Sub

	Public Property GroupName() As String
		Get
			Return m_GroupName
		End Get
		Set
			m_GroupName = Value
		End Set
	End Property
	Private m_GroupName As String
	Public Property Name() As String
		Get
			Return m_Name
		End Get
		Set
			m_Name = Value
		End Set
	End Property
	Private m_Name As String

	''' <summary>
	''' The value is always kept as text, whatever PropertyType says.
	''' </summary>
	Public Property Value() As String
		Get
			Return m_Value
		End Get
		Set
			m_Value = Value
		End Set
	End Property
	Private m_Value As String

	Public Property PropertyType() As EnumSuretyPropertyType
		Get
			Return m_PropertyType
		End Get
		Set
			m_PropertyType = Value
		End Set
	End Property
	Private m_PropertyType As EnumSuretyPropertyType
End Class
