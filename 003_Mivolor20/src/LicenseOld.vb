Option Explicit On
Imports System.IO
Imports System.Security
Imports System.Security.Cryptography
Imports System.Text
Imports Microsoft.Win32
Imports Microsoft.VisualBasic.CompilerServices

Public Class LicenseOld

#Region "State"
  Public Const METADATA_RELATIVE_PATH As String = "\metadata\library_info.bdb"

#End Region


  Public Sub New(ByVal FilePath As String)
  End Sub


  Public Function IsFeatureAllowed(ByVal p_FeatureName As String) As Boolean
    'NOTE: several strange approaches have been made historically, here
    '      is a simplified version
    Return True

  End Function


  Private Shared Function GetNewGUID() As System.Guid
    Dim NewGUID As System.Guid
    ' UuidCreate fills NewGUID by reference; any status other than RPC_S_OK becomes an exception
    ' naming that status, so callers never receive an unset GUID.
    Dim RPCResult As Integer = UuidCreate(NewGUID)
    Select Case RPCResult
      Case RPC_S_OK
        Return NewGUID

      Case RPC_S_OUT_OF_MEMORY
        Throw New Exception("UuidCreate returned RPC_S_OUT_OF_MEMORY")

      Case RPC_S_UUID_NO_ADDRESS
        Throw New Exception("UuidCreate returned RPC_S_UUID_NO_ADDRESS")

      Case RPC_S_UUID_LOCAL_ONLY
        Throw New Exception("UuidCreate returned RPC_S_UUID_LOCAL_ONLY")

      Case Else
        Throw New Exception("UuidCreate returned an un expected value = " + RPCResult.ToString)
    End Select

  End Function

  Public Shared Function GetMachineGUID() As Guid
    ' Makes sure the registry value exists before reading it from HKLM\SOFTWARE\<assembly
    ' name>\Cryptography, the same key CreateMachineGUID writes.
    CreateMachineGUID()
    Dim assemblyName As String = Preferences.GetAssemblyName
    Return New Guid(Registry.LocalMachine.OpenSubKey("SOFTWARE\" & assemblyName & "\Cryptography", True).GetValue("MachineGuid").ToString)
  End Function

  Private Shared Function CreateMachineGUID() As Boolean
    Try
      Dim assemblyName As String = Preferences.GetAssemblyName
      ' Each key level is created only when missing, so repeated calls leave existing keys alone;
      ' writing under HKLM normally needs administrative rights, and any failure just returns
      ' False.
      If Registry.LocalMachine.OpenSubKey("SOFTWARE\" & assemblyName) Is Nothing Then
        Registry.LocalMachine.CreateSubKey("SOFTWARE\" & assemblyName)
      End If
      If Registry.LocalMachine.OpenSubKey("SOFTWARE\" & assemblyName & "\Cryptography") Is Nothing Then
        Registry.LocalMachine.CreateSubKey("SOFTWARE\" & assemblyName & "\Cryptography")
      End If

      ' The GUID is written only when it is absent, so after the first successful run every call
      ' returns the same machine GUID.
      If Registry.LocalMachine.OpenSubKey("SOFTWARE\" & assemblyName & "\Cryptography").GetValue("MachineGuid") Is Nothing Then
        Registry.LocalMachine.OpenSubKey("SOFTWARE\" & assemblyName & "\Cryptography", True).SetValue("MachineGuid", GetNewGUID(), RegistryValueKind.String)
      End If
      Return True
    Catch ex As Exception
      Return False
    End Try

  End Function

  Private Shared Function GetMetadataHasH(ByVal p_MetadataFilePath As String) As String
    Return DTHasher.GetSHA1Hash(p_MetadataFilePath)
  End Function

  Public Shared Function GetSHA1(ByVal str As String) As String
    ' Same steps as LicenseNew.GetSHA1: ASCII bytes hashed and written as 40 lowercase hex
    ' characters, the format that license file lines must match.
    Dim SHA1Gen As SHA1 = SHA1.Create
    Dim ae As New System.Text.ASCIIEncoding()
    Dim mHash As Byte() = Nothing
    Dim sb As New StringBuilder

    'Compute the hash
    mHash = SHA1Gen.ComputeHash(ae.GetBytes(str))

    For i As Integer = 0 To mHash.Length - 1
      sb.AppendFormat("{0:x2}", mHash(i))
    Next


    Return sb.ToString
  End Function


  Private Shared Function CheckHash(ByVal p_MetadataFilePath As String, ByVal p_LicenseFilePath As String) As Boolean
    Try

      'this reads the file until a matching hash is found.

      'Read the string
      Dim line As String

      ' Each candidate puts its middle part between two copies of an identity, here machine GUID,
      ' metadata file hash, machine GUID; the metadata hash is uppercase hex while the GUID string
      ' is lowercase.
      Dim HashMAC As String = GetSHA1(GetMachineGUID.ToString _
                            & GetMetadataHasH(p_MetadataFilePath) _
                            & GetMachineGUID.ToString)

      ' Machine-wide candidate that uses a fixed literal in place of the metadata hash, so it
      ' matches whatever the library's metadata contains.
      Dim HashMachineMaster As String = GetSHA1(GetMachineGUID.ToString _
                                  & "MASTER_KEY_PLACEHOLDER" _
                                  & GetMachineGUID.ToString)

      Dim HashDN As String = Nothing
      Dim HashDNMaster As String = Nothing
      ' Domain candidates are built only when Domain.IsInDomain is true; the distinguished name is
      ' lower-cased so that its casing does not change the hash.
      If Domain.IsInDomain Then
        HashDN = GetSHA1(Domain.GetDN.ToLower() _
                    & GetMetadataHasH(p_MetadataFilePath) _
                    & Domain.GetDN.ToLower())

        HashDNMaster = GetSHA1(Domain.GetDN.ToLower() _
                            & "MASTER_KEY_PLACEHOLDER" _
                            & Domain.GetDN.ToLower())

      End If


      If File.Exists(p_LicenseFilePath) = False Then
        Return False
      End If

      'Open Stream
      Dim sr As StreamReader = Nothing
      Try
        sr = New StreamReader(p_LicenseFilePath)
        ' Reads line by line until ReadLine returns Nothing at end of file; a line must equal a
        ' candidate exactly, with no trailing spaces and no uppercase hex.
        While (InlineAssignHelper(line, sr.ReadLine()) IsNot Nothing)
          If HashMAC.Equals(line) OrElse HashMachineMaster.Equals(line) Then
            Return True
          Else
            If HashDN IsNot Nothing Then
              If HashDN.Equals(line) OrElse HashDNMaster.Equals(line) Then
                Return True
              End If
            End If
          End If
        End While
      Finally
        ' Closes the reader even when a match returns early from inside the loop.
        If sr IsNot Nothing Then sr.Close()
      End Try

      Return False

    Catch ex As Exception
      'If no license exists return False
      Return False
    End Try
  End Function

  Public Shared Function CheckIfLibraryHaveLicense(ByVal p_Path As String,
                                                  ByVal licenseFiles() As String) As Boolean
    Dim MetadataFileInfo As New IO.FileInfo(p_Path & METADATA_RELATIVE_PATH)

    If MetadataFileInfo.Exists = False Then
      Return False
    End If

    ' Tries each license file against the metadata file's full path and stops at the first match;
    ' an empty array returns False.
    For Each license As String In licenseFiles
      If CheckHash(MetadataFileInfo.FullName, license) Then
        Return True
      End If
    Next

    Return False
  End Function

  Public Shared Function CheckIfLibraryHaveMetadata(ByVal p_Path As String) As Boolean
    Dim MetadataFileInfo As New IO.FileInfo(p_Path & METADATA_RELATIVE_PATH)

    If MetadataFileInfo.Exists Then
      Return True
    Else
      Return False
    End If
  End Function

  ''' <summary>
  ''' LicenseUtilities uses this suffix to send a file to this checker instead of LicenseNew.
  ''' </summary>
  Public Shared LICENSE_EXTENSION As String = ".bfslic"

  Private Declare Function UuidCreateSequential Lib "rpcrt4.dll" Alias "UuidCreateSequential" (ByRef guid As System.Guid) As Integer

  Private Declare Function UuidCreate Lib "rpcrt4.dll" Alias "UuidCreate" (ByRef guid As System.Guid) As Integer

  ''' <summary>
  ''' Status values compared with UuidCreate's return in GetNewGUID; any other value is reported
  ''' with its raw number.
  ''' </summary>
  Private Const RPC_S_OK As Integer = 0
  Private Const RPC_S_OUT_OF_MEMORY As Integer = 14
  Private Const RPC_S_UUID_NO_ADDRESS As Integer = 1739
  Private Const RPC_S_UUID_LOCAL_ONLY As Integer = 1824

#Region " [Ex] VB6 Style Helper Functions "
  ''' <summary>
  ''' Assigns and returns in one expression so the While condition can both store the line just read
  ''' and test it for Nothing.
  ''' </summary>
  Private Shared Function InlineAssignHelper(Of T)(ByRef target As T, ByVal value As T) As T
    target = value
    Return value
  End Function
#End Region


End Class
