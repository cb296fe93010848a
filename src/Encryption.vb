Imports System.Globalization
Imports System.Security.Cryptography
Imports System.Text

''' <summary>
''' Reads the licence file: 16 bytes of salt, a 16-byte IV, then AES-256-CBC (PKCS7) ciphertext
''' whose key is Rfc2898DeriveBytes(password, salt, 10000 iterations). The plain text is UTF-8,
''' one licence a line: serial,licensee name,licence date,expiry date (dates yyyy-MM-dd).
''' </summary>
Module Encryption

    Public Function GetLicenseInfo(ByVal serial As String, ByVal licenseFile As String, ByVal password As String) As String
        Try
            Dim data As Byte() = System.IO.File.ReadAllBytes(licenseFile)
            Dim salt(15) As Byte
            Dim iv(15) As Byte
            Array.Copy(data, 0, salt, 0, 16)
            Array.Copy(data, 16, iv, 0, 16)
            Using kdf As New Rfc2898DeriveBytes(password, salt, 10000), cipher As Aes = Aes.Create()
                cipher.Key = kdf.GetBytes(32)
                cipher.IV = iv
                Using decryptor As ICryptoTransform = cipher.CreateDecryptor()
                    Dim plain As Byte() = decryptor.TransformFinalBlock(data, 32, data.Length - 32)
                    For Each record As String In Encoding.UTF8.GetString(plain).Split(New Char() {ChrW(13), ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
                        Dim fields As String() = record.Split(","c)
                        If fields.Length >= 4 AndAlso fields(0).Trim() = serial Then Return record
                    Next
                End Using
            End Using
        Catch ex As Exception
        End Try
        Return "Serial number not found"
    End Function

    Public Sub ParseLicenseInfo(ByVal info As String)
        Dim fields As String() = info.Split(","c)
        licensenum = fields(0).Trim()
        licenseename = fields(1).Trim()
        licensedate = Date.ParseExact(fields(2).Trim(), "yyyy-MM-dd", CultureInfo.InvariantCulture)
        licenseexpire = Date.ParseExact(fields(3).Trim(), "yyyy-MM-dd", CultureInfo.InvariantCulture)
    End Sub
End Module
