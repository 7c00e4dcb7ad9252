Imports System.IO
Imports System.Text

Namespace License.ClientSide
''' <summary>
''' Base for storage that keeps the record as text in a stream. Subclasses only supply the stream in
''' OnPersistSurety and OnRestoreSurety.
''' </summary>
Public MustInherit Class StreamSuretyStorage
  Implements ISuretyStorage

#Region "Fields"

  Private _keysetName As String = Nothing 

#End Region

#Region "Interface"

#Region "Instance"

#Region "Constructor"

  Protected Sub New()

  End Sub

#End Region

#Region "Interface Implementation"

#Region "Initialize"

  ''' <summary>
  ''' Must run before any persist or restore, because SuretyFileName walks KeysetName and throws
  ''' while it is Nothing.
  ''' </summary>
  Public Sub Initialize(ByVal keysetName As String) _
   Implements ISuretyStorage.Initialize

    ' set the keyset Name
    _keysetName = keysetName

    ' initialize the storage
    OnInitialize(keysetName)

  End Sub

  Protected Overridable Sub OnInitialize(ByVal keysetName As String)

  End Sub

#End Region

#Region "Persist Surety"

  Public Sub PersistSurety(ByVal surety As String) _
   Implements ISuretyStorage.PersistSurety

    ' persist the surety
    OnPersistSurety(surety)

  End Sub

  Protected MustOverride Sub OnPersistSurety( _
   ByVal surety As String)

#End Region

#Region "Restore Surety"

  Public Function RestoreSurety() As String _
   Implements ISuretyStorage.RestoreSurety

    ' restore the suretty
    Return OnRestoreSurety()

  End Function

  Protected MustOverride Function OnRestoreSurety() As String

#End Region

#End Region

#Region "Helpers"

  Protected ReadOnly Property KeysetName() As String
    Get
      Return _keysetName
    End Get
  End Property

  Protected Sub WriteSurety(ByVal stream As Stream, _
   ByVal surety As String)

    Dim writer As StreamWriter = Nothing
    Try
      ' create a new file
      writer = New StreamWriter(stream)

      ' write the surety to the file
      writer.Write(surety)
      writer.Flush()

      ' close the file
      writer.Close()
      writer = Nothing

    Finally

      ' close the stream
      If (writer Is Nothing) = False Then
        writer.Close()
      End If
    End Try
  End Sub

  Protected Function ReadSurety(ByVal stream As Stream) As String

    ' define the file reader
    Dim reader As TextReader

    reader = Nothing

    Try

      ' create a new file reader
      reader = New StreamReader(stream)

      ' read the surety
      Dim surety As String = reader.ReadToEnd()

      ' close the file
      reader.Close()
      reader = Nothing

      ' return the surety from the file
      Return surety

    Finally

      ' close the file in the event of an exception
      If reader Is Nothing = False Then
        reader.Close()
      End If

    End Try

  End Function

  ''' <summary>
  ''' Characters invalid in file names are dropped. For example, keyset "my:set" gives
  ''' ".lmimyset.dat" and an empty keyset gives ".lmi.dat". Keysets that differ only in dropped
  ''' characters share one file.
  ''' </summary>
  Protected ReadOnly Property SuretyFileName() As String
    Get
      Dim filename As New StringBuilder

      Dim invalidcharacters As New List(Of Char)( _
       Path.GetInvalidFileNameChars)

      filename.Append(".lmi")

      For Each c As Char In Me.KeysetName
        If invalidcharacters.Contains(c) = False Then
          filename.Append(c)
        End If
      Next

      filename.Append(".dat")

      Return filename.ToString

    End Get
  End Property

#End Region

#End Region

#End Region

End Class
End Namespace
