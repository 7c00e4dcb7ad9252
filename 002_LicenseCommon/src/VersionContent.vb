Imports System.ComponentModel

<Serializable()>
Public Class VersionContent
  Inherits ApiTransferObject

  Public Sub New()
    Me.SerializationValue = New Version(0, 0, 0, 0).ToString
  End Sub

  Public Sub New(version As Version)
    If version Is Nothing Then Throw New ArgumentNullException("version")
    Me.SerializationValue = version.ToString
  End Sub

  ''' <summary>
  ''' The public setter lets XML serialization carry the text form, while the editor hides it and
  ''' shows Version instead.
  ''' </summary>
  <EditorBrowsable(EditorBrowsableState.Never)>
  Public Property SerializationValue As String

  ''' <summary>
  ''' Each read parses SerializationValue anew, so an invalid stored string throws here.
  ''' </summary>
  <Xml.Serialization.XmlIgnore()>
  Public Property Version As Version
    Get
      Return Global.System.Version.Parse(Me.SerializationValue)
    End Get
    Set(value As Version)
      If value Is Nothing Then Throw New ArgumentNullException("version")
      ' ToString keeps only the defined parts, so new Version(1, 2) is stored as "1.2", which
      ' Parse reads back.
      Me.SerializationValue = value.ToString
    End Set
  End Property

End Class
