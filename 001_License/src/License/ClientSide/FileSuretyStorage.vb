Imports System.IO
Namespace License.ClientSide
''' <summary>
''' A mechanism for storing and retrieving surety data to and from
''' a file
''' </summary>
Public Class FileSuretyStorage
  Inherits StreamSuretyStorage

#Region "Fields and Defaults"

  Private _filePath As String = Nothing

#End Region

#Region "Interface"

#Region "Constructor"

  Public Sub New()

    MyBase.New()

  End Sub

  Public Sub New(ByVal filePath As String)

    MyBase.New()

    ' set the file path
    Me.FilePath = filePath

  End Sub

#End Region

#Region "Properties"

  Public Property FilePath As String
    Get
      Return _filePath
    End Get
    Set(ByVal value As String)
      _filePath = value
    End Set
  End Property

#End Region

#Region "Methods"

#Region "Interface Implementation"

#Region "Persist Surety"

  ''' <summary>
  ''' Without FilePath, SuretyFileName gives a relative name, which resolves against the process's
  ''' current directory.
  ''' </summary>
  Protected Overrides Sub OnPersistSurety(ByVal surety As String)

    Dim suretyFilePath As String = Me.FilePath
    If (suretyFilePath Is Nothing) Then
      suretyFilePath = SuretyFileName()
    End If

    ' define the file stream
    Dim filestream As FileStream
    filestream = Nothing

    Try


      ' create a file stream for writing
      filestream = New FileStream(suretyFilePath, _
       FileMode.Create, FileAccess.Write)

      ' write the surety to the stream
      WriteSurety(filestream, surety)

      ' close the file stream
      filestream.Close()
      ' Cleared after Close so the Finally block only closes the stream when writing threw.
      filestream = Nothing

    Finally

      ' close the file stream in the event of an exception
      If filestream Is Nothing = False Then
        filestream.Close()
      End If

    End Try

  End Sub

#End Region

#Region "Restore Surety"

  Protected Overrides Function OnRestoreSurety() As String

    Dim suretyFilePath As String = Me.FilePath
    If (suretyFilePath Is Nothing) Then
      suretyFilePath = SuretyFileName()
    End If

    ' test for existance
    If File.Exists(suretyFilePath) = False Then
      Return Nothing
    End If

    ' define the file stream
    Dim filestream As FileStream
    filestream = Nothing

    Try

      ' create a file stream for reading
      filestream = New FileStream(suretyFilePath, _
       FileMode.Open, FileAccess.Read)

      ' read the surety from the stream
      Dim surety As String = ReadSurety(filestream)

      ' close the file stream
      filestream.Close()
      filestream = Nothing

      ' return the surety
      Return surety

    Finally

      ' close the file stream
      If filestream Is Nothing = False Then
        filestream.Close()
      End If

    End Try

  End Function

#End Region

#End Region

#End Region

#End Region

End Class
End Namespace
