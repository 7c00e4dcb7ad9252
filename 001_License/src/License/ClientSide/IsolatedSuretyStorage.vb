Imports System.IO
Imports System.IO.IsolatedStorage

Namespace License.ClientSide
''' <summary>
''' A mechanism for storing and retrieving surety data to and from
''' isolated storage
''' </summary>
Public Class IsolatedSuretyStorage
  Inherits StreamSuretyStorage

#Region "Fields"

  ''' <summary>
  ''' When left Nothing, each call opens the machine store for the domain and disposes it
  ''' afterwards. A store set by the caller is used as is and never disposed here, so the caller
  ''' owns it.
  ''' </summary>
  Private _store As IsolatedStorageFile = Nothing
  Private _filePath As String = Nothing

#End Region

#Region "Interface"

#Region "Constructor"

  Public Sub New()

    MyBase.New()

  End Sub

#End Region

#Region "Properties"

  Public Property StorageFile As IsolatedStorageFile
    Get
      Return _store
    End Get
    Set(ByVal value As IsolatedStorageFile)
      _store = value
    End Set
  End Property

  Public Property FilePath As String
    Get
      Return _filePath
    End Get
    Set(ByVal value As String)
      _filePath = value
    End Set
  End Property

  ''' <summary>
  ''' Without an explicit path, the keyset-based name from SuretyFileName is used.
  ''' </summary>
  Private Function GetFilePath() As String

    If (FilePath Is Nothing) Then
      Return SuretyFileName
    Else
      Return FilePath
    End If

  End Function

#End Region

#Region "Methods"

#Region "Interface Implementation"

#Region "Persist Surety"

  Protected Overrides Sub OnPersistSurety(ByVal surety As String)

    ' open the storage area
    Dim storagearea As IsolatedStorageFile = GetIsolatedStorageFile()

    Try

      ' define the stream
      Dim filestream As Stream = Nothing
      Try

        ' create a isolated storage file stream for writing
        filestream = New IsolatedStorageFileStream(GetFilePath, _
         FileMode.Create, FileAccess.Write, storagearea)

        ' write the surety to the stream
        WriteSurety(filestream, surety)

        ' close the file stream
        filestream.Close()
        ' Clearing the reference after Close means the Finally block only closes the stream when
        ' writing threw.
        filestream = Nothing

      Finally

        ' close the file stream in the event of an exception
        If filestream Is Nothing = False Then
          filestream.Close()
        End If

      End Try

    Finally

      ' close the storage area
      CloseIsolatedStorageFile(storagearea)

    End Try

  End Sub

#End Region

#Region "Restore Surety"

  ''' <summary>
  ''' Returns Nothing when no single matching file exists in the store.
  ''' </summary>
  Protected Overrides Function OnRestoreSurety() As String

    ' open the storage area
    Dim storagearea As IsolatedStorageFile = GetIsolatedStorageFile()

    Try

      ' get the file path
      Dim path As String = GetFilePath()

      ' test for existance
      If FileExists(storagearea, path) Then

        ' fitestream
        Dim filestream As Stream = Nothing
        Try

          ' create a isolated storage file stream for reading
          filestream = New IsolatedStorageFileStream(path, _
           FileMode.Open, FileAccess.Read, storagearea)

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
      End If

    Finally

      ' close the storage area
      CloseIsolatedStorageFile(storagearea)

    End Try

    Return Nothing

  End Function

#End Region

#End Region

#Region "Helpers"

  ''' <summary>
  ''' GetFileNames takes a search pattern, so wildcards in the path may match several files.
  ''' Anything other than exactly one match counts as missing.
  ''' </summary>
  Private Function FileExists(ByVal store As IsolatedStorageFile, _
   ByVal searchPath As String) As Boolean

    ' check for existance of only one file
    If store.GetFileNames(searchPath).Length = 1 Then
      Return True
    Else
      Return False
    End If

  End Function

  Private Function GetIsolatedStorageFile() As IsolatedStorageFile

    ' return the storage file if set
    If (StorageFile Is Nothing = False) Then
      Return StorageFile
    End If

    ' get the storage area
    Return IsolatedStorageFile.GetMachineStoreForDomain()

  End Function

  Private Sub CloseIsolatedStorageFile( _
   ByVal storagearea As IsolatedStorageFile)

    ' only close the storage area if we created the reference
    If (StorageFile Is Nothing) Then
      storagearea.Dispose()
    End If

  End Sub

#End Region

#End Region

#End Region

End Class
End Namespace
