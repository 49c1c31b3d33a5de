' Resolves, and creates on demand, the folders the program reads and writes, starting from two
' roots. The shared root is a PDM folder under common application data, with a fallback to the
' temp path if a test file cannot be created there. The per-user root is always a PDM folder under
' the temp path. Both roots are worked out once, cached in shared fields under one lock and then
' reused. The Client and Server nested classes build their subfolders on these roots, and every
' getter creates its folder if it is missing.
Option Explicit On
Option Strict On
Imports System.IO
Imports System.Configuration

Public Class WorkSpace

  Private Const APP_DATA_PRODUCT_FOLDER_NAME As String = "PDM"

#Region " Private Members "
  ''' <summary>
  ''' An empty value means the root is not yet resolved; the first call to GetRootSharedDirectory
  ''' fills it in.
  ''' </summary>
  Private Shared mstrRootSharedDirectory As String = String.Empty
  Private Shared mstrRootMyDirectory As String = String.Empty
  ''' <summary>
  ''' A single lock guards both root fields, so the two root getters never run their first-time
  ''' setup at once.
  ''' </summary>
  Private Shared moRootLock As New Object()
#End Region


#Region " Services (Used by Nested Classes) "
  ''' <summary>
  ''' The method tests whether it can write to the folder by creating a randomly named file, then
  ''' closing and deleting it in Finally. The Finally block runs whether the application data folder
  ''' worked or the code fell back to the temp path.
  ''' </summary>
  Public Shared Function GetRootSharedDirectory() As String
    ' Locking not necessary, just document intent
    SyncLock (moRootLock)
      If (mstrRootSharedDirectory Is Nothing) OrElse (mstrRootSharedDirectory.Length = 0) Then
        ' 1. Build folder path
        ' 2. Test whether we can create in that location
        ' 3. If not, use temp\{folder name}

        Dim fs As FileStream = Nothing
        Dim strTempFileName As String = String.Empty
        Try
          mstrRootSharedDirectory = Path.Combine(System.Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), APP_DATA_PRODUCT_FOLDER_NAME)
          If (Not Directory.Exists(mstrRootSharedDirectory)) Then
            Directory.CreateDirectory(mstrRootSharedDirectory)
          End If

          strTempFileName = Path.Combine(mstrRootSharedDirectory, Path.GetRandomFileName)
          ' There is a snowball's chance that this file already exists in the appdata directory.
          ' Code is here for completness.
          If File.Exists(strTempFileName) Then
            File.SetAttributes(strTempFileName, FileAttributes.Normal)
            File.Delete(strTempFileName)
          End If

          fs = File.Create(strTempFileName)
        Catch ex As System.Exception
          ' Any exception above, whether from creating the folder or the test file, lands here,
          ' and the temp path becomes the cached shared root for every later call.
          mstrRootSharedDirectory = Path.Combine(System.IO.Path.GetTempPath(), APP_DATA_PRODUCT_FOLDER_NAME)
          If (Not Directory.Exists(mstrRootSharedDirectory)) Then
            Directory.CreateDirectory(mstrRootSharedDirectory)
          End If

        Finally
          If fs IsNot Nothing Then
            fs.Close()
            fs.Dispose()
            fs = Nothing
          End If
          If File.Exists(strTempFileName) Then
            File.SetAttributes(strTempFileName, FileAttributes.Normal)
            File.Delete(strTempFileName)
          End If
        End Try
      End If
    End SyncLock
    Return mstrRootSharedDirectory
  End Function

  ''' <summary>
  ''' No write test is made here, and the root is taken straight from Path.GetTempPath.
  ''' </summary>
  Public Shared Function GetRootMyDirectory() As String
    ' Locking not necessary, just document intent
    SyncLock (moRootLock)
      If (mstrRootMyDirectory Is Nothing) OrElse (mstrRootMyDirectory.Length = 0) Then

        mstrRootMyDirectory = Path.Combine(Path.GetTempPath, APP_DATA_PRODUCT_FOLDER_NAME)
        If (Not Directory.Exists(mstrRootMyDirectory)) Then
          Directory.CreateDirectory(mstrRootMyDirectory)
        End If

      End If
    End SyncLock

    Return mstrRootMyDirectory
  End Function
#End Region

#Region " Nested Classes "

  Public Class Client

#Region " Services "

    Public Shared Function GetSettingsFileDirectory() As String
      Dim strDir As String = WorkSpace.GetRootMyDirectory
      Return strDir
    End Function

    Public Shared Function GetSettingsFile() As String
      Dim strFile As String = String.Empty
      ' Settings.xml sits directly in the per-user root, not in a subfolder.
      strFile = Path.Combine(GetSettingsFileDirectory, "Settings.xml")
      Return strFile
    End Function

    Public Shared Function GetDefaultCacheDirectory() As String
      Dim strDir As String = String.Empty
      ' Because it is built on the shared root, the cache follows that root's fallback to the temp
      ' path when application data is not writable.
      strDir = Path.Combine(WorkSpace.GetRootSharedDirectory, "Cache")
      If (Not Directory.Exists(strDir)) Then
        Directory.CreateDirectory(strDir)
      End If
      Return strDir
    End Function

    Public Shared Function GetUploadDirectory() As String
      Dim strDir As String = String.Empty
      ' Upload and temp folders both live under the per-user root.
      strDir = Path.Combine(WorkSpace.GetRootMyDirectory, "Q")
      If (Not Directory.Exists(strDir)) Then
        Directory.CreateDirectory(strDir)
      End If
      Return strDir
    End Function

    Public Shared Function GetTempDirectory() As String
      Dim strDir As String = String.Empty
      strDir = Path.Combine(WorkSpace.GetRootMyDirectory, "Temp")
      If (Not Directory.Exists(strDir)) Then
        Directory.CreateDirectory(strDir)
      End If
      Return strDir
    End Function

#End Region

  End Class

  Public Class Server

#Region " Private Members "
    ''' <summary>
    ''' Stays empty until GetRootTempDirectory first resolves a folder, and is then returned
    ''' unchanged on later calls.
    ''' </summary>
    Private Shared mstrServerCacheDirectory As String = String.Empty
#End Region

#Region " Services "
    ''' <summary>
    ''' Every call creates a new, distinct folder under GetRootTempDirectory, and this method only
    ''' creates it.
    ''' </summary>
    Public Shared Function GetTempWorkspaceDirectory() As String
      Dim strDir As String = String.Empty
      ' One subfolder per call, named by DateTime.Now.Ticks plus a Guid, so two calls that read
      ' the same Ticks value still get different folders.
      strDir = Path.Combine(GetRootTempDirectory, DateTime.Now.Ticks.ToString & "_" & Guid.NewGuid().ToString("N"))
      If (Not Directory.Exists(strDir)) Then
        Directory.CreateDirectory(strDir)
      End If
      Return strDir
    End Function

    Public Shared Function GetRootTempDirectory() As String
      Dim strWorkingDir As String = String.Empty
      Dim strTempDirectoryInConfig As String = String.Empty
      If (mstrServerCacheDirectory Is Nothing) OrElse _
            (mstrServerCacheDirectory.Length = 0) Then
          ' The CacheDirectory setting is used only if it names a folder that already exists; it
          ' is never created. For example, if the setting names a missing folder, the code falls
          ' through to SERVER_TEMP under the per-user root.
          strTempDirectoryInConfig = ConfigurationManager.AppSettings.Get("CacheDirectory")
          If (strTempDirectoryInConfig IsNot Nothing) AndAlso (strTempDirectoryInConfig.Length > 0) Then
              If (Directory.Exists(strTempDirectoryInConfig)) Then
                  ' Set the directory in configuration first
                  strWorkingDir = strTempDirectoryInConfig
              End If
          End If

          If (strWorkingDir Is Nothing) OrElse _
            (strWorkingDir.Length = 0) Then
              strWorkingDir = Path.Combine(WorkSpace.GetRootMyDirectory, "SERVER_TEMP")
          End If

          ' Only the SERVER_TEMP fallback can be missing at this point, because a configured
          ' folder was already checked to exist.
          If (Not Directory.Exists(strWorkingDir)) Then
              Directory.CreateDirectory(strWorkingDir)
          End If
          mstrServerCacheDirectory = strWorkingDir
          Return mstrServerCacheDirectory
      Else
          Return mstrServerCacheDirectory
      End If
    End Function

#End Region

  End Class

#End Region

End Class
