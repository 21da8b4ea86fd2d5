Imports System.IO
Imports System.Security.Cryptography

Public NotInheritable Class DTHasher

  Private Sub New()
  End Sub

  ''' <summary>
  ''' Encodes as UTF-16 little-endian, two bytes per character, unlike the ASCII encoding used by
  ''' the license classes' GetSHA1 helpers.
  ''' </summary>
  Private Shared Function ConvertStringToByteArray(ByVal data As String) As Byte()
    Return (New System.Text.UnicodeEncoding).GetBytes(data)
  End Function

  Private Shared Function GetFileStream(ByVal pathName As String) As FileStream
    ' FileShare.ReadWrite lets the file be hashed while another process still has it open for
    ' writing.
    Return New FileStream(pathName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
  End Function

  ''' <summary>
  ''' Streams the file through SHA-1 and returns 40 uppercase hex characters; BitConverter gives
  ''' pairs like "0A-1B-..." and removing the dashes leaves "0A1B...".
  ''' </summary>
  Public Shared Function GetSHA1Hash(ByVal pathName As String) As String
    Dim strResult As String = String.Empty
    Dim strHashData As String = String.Empty
    Dim arrbytHashValue() As Byte
    Dim oFileStream As FileStream = Nothing
    Dim oSHA1Hasher As New SHA1CryptoServiceProvider

    Try
      oFileStream = GetFileStream(pathName)
      arrbytHashValue = oSHA1Hasher.ComputeHash(oFileStream)
      oFileStream.Close()

      strHashData = BitConverter.ToString(arrbytHashValue)
      strHashData = strHashData.Replace("-", "")
      strResult = strHashData
    Catch ex As Exception
      ' On any failure the user sees a message box and the caller gets an empty string instead of
      ' an exception.
      MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    End Try

    Return strResult
  End Function

  ''' <summary>
  ''' Same steps with MD5, giving 32 uppercase hex characters; here the Finally block also closes
  ''' the stream when hashing fails.
  ''' </summary>
  Public Shared Function GetMD5Hash(ByVal pathName As String) As String
    Dim strResult As String = String.Empty
    Dim strHashData As String = String.Empty
    Dim arrbytHashValue() As Byte
    Dim oFileStream As FileStream = Nothing
    Dim oMD5Hasher As New MD5CryptoServiceProvider

    Try
      oFileStream = GetFileStream(pathName)
      arrbytHashValue = oMD5Hasher.ComputeHash(oFileStream)
      oFileStream.Close()

      strHashData = BitConverter.ToString(arrbytHashValue)
      strHashData = strHashData.Replace("-", "")
      strResult = strHashData
    Catch ex As Exception
      MessageBox.Show(ex.Message, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error, MessageBoxDefaultButton.Button1)
    Finally
      If oFileStream IsNot Nothing Then oFileStream.Close()
    End Try

    Return strResult
  End Function

End Class
