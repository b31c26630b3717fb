Imports System.Text
Imports System.Runtime.InteropServices

''' <summary>
''' Class for encrypting and decrypting data using Microsoft CAPI
''' libraries. 
''' </summary>
''' <remarks>
''' The RC2 algorithm is used with a key derived from an MD5 hash
''' of the passphrase.
''' </remarks>
Public Class clsCrypto

    #Region " CAPI Structures, Functions, Constants "

    ''' <summary>
    ''' Private constructor: every member is Shared, so the class is used only through its static
    ''' methods and is never instantiated.
    ''' </summary>
    Private Sub New()
    End Sub

    ''' <summary>
    ''' Converts the string to UTF-16 little-endian bytes (two bytes per character, so "ab" becomes
    ''' 4 bytes) and encrypts those; DecryptW reverses this by decoding the decrypted bytes the same
    ''' way.
    ''' </summary>
    Public Shared Function Encrypt(ByVal PassPhrase As String, _
        ByVal Data As String) As Byte()

        Return Encrypt(PassPhrase, Encoding.Unicode.GetBytes(Data))
    End Function

    ''' <summary>
    ''' Encrypts a byte array with an RC2 key derived from the passphrase, in two CryptEncrypt
    ''' passes: the first only measures the output size, the second encrypts in place inside a
    ''' buffer of that size. The provider and key handles live only for this call and are released
    ''' in the Finally block, even when Failed throws.
    ''' </summary>
    Public Shared Function Encrypt(ByVal PassPhrase As String, _
        ByVal Data As Byte()) As Byte()

        Dim encrypted As Byte() = Nothing
        Dim hProv As IntPtr = IntPtr.Zero
        Dim hKey As IntPtr = IntPtr.Zero

        Try

            'acquire a temporary crypto context
            If Not WinApi.CryptAcquireContext(hProv, Nothing, _
            WinApi.MS_DEF_PROV, WinApi.PROV_RSA_FULL, _
            WinApi.CRYPT_VERIFYCONTEXT) Then
                ' Failed always throws, so control never continues past a failed API call.
                Failed("CryptAcquireContext")
            End If

            'construct the cryptokey
            hKey = GetCryptoKey(hProv, PassPhrase)

            'Get required buffer length
            Dim dataLength As Integer = Data.Length
            ' With a null data buffer and Final set, CryptEncrypt only writes the needed output
            ' size into dataLength; the final block of a block cipher is padded, so 10 input bytes
            ' with 8-byte blocks report 16.
            Dim bufferLength As Integer = Data.Length
            If Not WinApi.CryptEncrypt(hKey, IntPtr.Zero, True, _
            0, Nothing, dataLength, bufferLength) Then
                Failed("CryptEncrypt")
            End If

            ' The buffer is sized for the padded output while only the first Data.Length bytes
            ' hold plaintext; the rest is room for padding.
            encrypted = New Byte(dataLength - 1) {}
            Buffer.BlockCopy(Data, 0, encrypted, 0, Data.Length)

            'Encrypt block
            dataLength = Data.Length
            ' Second pass: dataLength is reset to the plaintext length because the first call
            ' overwrote it, and bufferLength tells the API how much room it may fill. The
            ' ciphertext replaces the plaintext in the same array.
            bufferLength = encrypted.Length

            If Not WinApi.CryptEncrypt(hKey, IntPtr.Zero, True, _
                0, encrypted, dataLength, bufferLength) Then
                Failed("CryptEncrypt")
            End If

        Finally
            If Not hKey.Equals(IntPtr.Zero) Then
                WinApi.CryptDestroyKey(hKey)
            End If
            If Not hProv.Equals(IntPtr.Zero) Then
                WinApi.CryptReleaseContext(hProv, 0)
            End If
        End Try

        ' The returned array is the whole buffer sized by the first pass.
        Return encrypted
    End Function

    ''' <remarks>
    ''' If decrypted data is a Unicode string, use the 
    ''' DecryptW method to decrypt and convert the data to unicode
    ''' formatted string.
    ''' </remarks>
    Public Shared Function DecryptW( _
        ByVal PassPhrase As String, _
        ByVal Data As Byte()) As String

        Dim bytDecrypted As Byte()
        bytDecrypted = Decrypt(PassPhrase, Data)

        Try
            ' Decodes the bytes as UTF-16, matching the string overload of Encrypt; a decoding
            ' exception yields an empty string, but errors from Decrypt are raised before this Try
            ' and still propagate.
            DecryptW = System.Text.Encoding.Unicode.GetString(bytDecrypted, 0, bytDecrypted.Length)
        Catch ex As Exception
            DecryptW = ""
        End Try
    End Function

    ''' <summary>
    ''' Decrypts data made by Encrypt with the same passphrase and returns the plaintext bytes. The
    ''' input is cloned first because CryptDecrypt works in place; without the copy the caller's
    ''' array would be overwritten.
    ''' </summary>
    Public Shared Function Decrypt(ByVal PassPhrase As String, _
        ByVal Data As Byte()) As Byte()
        Dim encryptedData As Byte() = CType(Data.Clone(), Byte())
        Dim decryptedUnicodeString As Byte() = Nothing
        Dim hProv As IntPtr = IntPtr.Zero
        Dim hKey As IntPtr = IntPtr.Zero

        Try
            'acquire a temporary crypto context
            If Not WinApi.CryptAcquireContext(hProv, Nothing, _
            WinApi.MS_DEF_PROV, WinApi.PROV_RSA_FULL, _
            WinApi.CRYPT_VERIFYCONTEXT) Then
                Failed("CryptAcquireContext")
            End If

            'construct the cryptokey
            hKey = GetCryptoKey(hProv, PassPhrase)

            'Decrypt data
            Dim dataLength As Integer = encryptedData.Length
            ' dataLength goes in as the ciphertext length and comes back as the plaintext length
            ' once the padding of the final block is removed, e.g. 16 in, 10 out.
            If Not WinApi.CryptDecrypt(hKey, IntPtr.Zero, True, _
                0, encryptedData, dataLength) Then
                Failed("CryptDecrypt")
            End If

            ' Only the first dataLength bytes of the working buffer are plaintext, so they are
            ' copied into an array of exactly that size.
            decryptedUnicodeString = New Byte(dataLength - 1) {}
            Buffer.BlockCopy(encryptedData, 0, decryptedUnicodeString, _
                0, dataLength)

        Finally
            If Not hKey.Equals(IntPtr.Zero) Then
                WinApi.CryptDestroyKey(hKey)
            End If

            If Not hProv.Equals(IntPtr.Zero) Then
                WinApi.CryptReleaseContext(hProv, 0)
            End If

        End Try

        Return decryptedUnicodeString
    End Function

    #Region " Private Helper Functions "

    ''' <summary>
    ''' Hashes the passphrase with MD5 and derives the RC2 key from that hash, so the same
    ''' passphrase gives the same key in Encrypt and Decrypt. The caller owns the returned key
    ''' handle and must destroy it; the hash handle is destroyed here.
    ''' </summary>
    Private Shared Function GetCryptoKey(ByVal hProv As IntPtr, _
            ByVal passphrase As String) As IntPtr
        Dim hHash As IntPtr = IntPtr.Zero
        Dim Key As IntPtr = IntPtr.Zero

        Try
            If Not WinApi.CryptCreateHash(hProv, WinApi.CALG_MD5, _
                IntPtr.Zero, 0, hHash) Then
                Failed("CryptCreateHash")
            End If

            ' Characters outside ASCII become '?' before hashing.
            Dim passphraseBytes As Byte() = _
            Encoding.ASCII.GetBytes(passphrase)

            If Not WinApi.CryptHashData(hHash, _
            passphraseBytes, passphraseBytes.Length, 0) Then
                Failed("CryptHashData")
            End If

            If Not WinApi.CryptDeriveKey(hProv, _
            WinApi.CALG_RC2, hHash, WinApi.CRYPT_EXPORTABLE, Key) Then
                Failed("CryptDeriveKey")
            End If

        Finally
            If Not hHash.Equals(IntPtr.Zero) Then
                WinApi.CryptDestroyHash(hHash)
            End If
        End Try

        Return Key
    End Function

    ''' <summary>
    ''' Turns the last Win32 error of a failed CAPI call into a SystemException naming the call; it
    ''' never returns normally. The error is read first, before any other call can overwrite it.
    ''' </summary>
    Private Shared Sub Failed(ByVal command As String)
        'Get last error and throw exception
        Dim lastError As Integer = Marshal.GetLastWin32Error()
        Dim sb As New StringBuilder(500)

        Try
            'Attempt to retrieve text description of last error 
            'from the system. If the call fails, throws exception.
            WinApi.FormatMessage(WinApi.FORMAT_MESSAGE_FROM_SYSTEM, _
            Nothing, lastError, 0, sb, 500, Nothing)
        Catch
            sb.Append("N/A.")
        End Try

        ' The code is shown in lowercase hex, e.g. lastError 87 gives "Last error - 0x57.".
        Throw New SystemException(String.Format("{0} failed." & vbCrLf _
            & "Last error - 0x{1:x}." & vbCrLf & "Error message - {2}", _
            command, lastError, sb.ToString()))
    End Sub

    #End Region

    #Region " P/Invoke Wrapper "

    ''' <summary>
    ''' P/Invoke declarations bound to coredll.dll, each with SetLastError so
    ''' Marshal.GetLastWin32Error in Failed sees the error of the failed call.
    ''' </summary>
    Private Class WinApi

        ''' <summary>
        ''' ALG ID parts: a class, a type and a sub-ID are combined with Or into the CALG values
        ''' below.
        ''' </summary>
        Private Const ALG_CLASS_HASH As Integer = &H8000
        Private Const ALG_TYPE_ANY As Integer = 0
        Private Const ALG_CLASS_DATA_ENCRYPT As Integer = &H6000
        Private Const ALG_TYPE_STREAM As Integer = &H800
        Private Const ALG_TYPE_BLOCK As Integer = &H600
        Private Const ALG_SID_DES As Integer = 1
        Private Const ALG_SID_RC4 As Integer = 1
        Private Const ALG_SID_RC2 As Integer = 2
        Private Const ALG_SID_MD5 As Integer = 3

        Public Const MS_DEF_PROV As String = _
        "Microsoft Base Cryptographic Provider v1.0"
        Public Const PROV_RSA_FULL As Integer = 1
        ''' <summary>
        ''' Verify context: no persistent key container is opened, which is why CryptAcquireContext
        ''' gets Nothing for the container name.
        ''' </summary>
        Public Const CRYPT_VERIFYCONTEXT As Integer = &HF0000000
        Public Const CRYPT_EXPORTABLE As Integer = 1

        Private Const CryptDll As String = "coredll.dll"
        Private Const KernelDll As String = "coredll.dll"

        <DllImport(CryptDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function CryptAcquireContext(ByRef phProv _
            As IntPtr, ByVal pszContainer As String, _
            ByVal pszProvider As String, ByVal dwProvType _
            As Integer, ByVal dwFlags As Integer) As Boolean
        End Function

        <DllImport(CryptDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function CryptReleaseContext(ByVal hProv _
            As IntPtr, ByVal dwFlags As Integer) As Boolean
        End Function

        <DllImport(CryptDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function CryptDeriveKey(ByVal hProv _
            As IntPtr, ByVal Algid As Integer, ByVal hBaseData _
            As IntPtr, ByVal dwFlags As Integer, ByRef phKey As _
            IntPtr) As Boolean
        End Function

        <DllImport(CryptDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function CryptCreateHash(ByVal hProv _
            As IntPtr, ByVal Algid As Integer, ByVal hKey As _
            IntPtr, ByVal dwFlags As Integer, ByRef phHash As _
            IntPtr) As Boolean
        End Function

        <DllImport(CryptDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function CryptHashData(ByVal hHash _
            As IntPtr, ByVal pbData As Byte(), ByVal dwDataLen _
            As Integer, ByVal dwFlags As Integer) As Boolean
        End Function

        ''' <summary>
        ''' pbData may be Nothing for a size-only query; pdwDataLen is in/out (input length in,
        ''' output length out) and dwBufLen caps how much the call may write.
        ''' </summary>
        <DllImport(CryptDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function CryptEncrypt(ByVal hKey As _
            IntPtr, ByVal hHash As IntPtr, ByVal Final As _
            Boolean, ByVal dwFlags As Integer, ByVal pbData _
            As Byte(), ByRef pdwDataLen As Integer, ByVal _
            dwBufLen As Integer) As Boolean
        End Function

        <DllImport(CryptDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function CryptDecrypt(ByVal hKey As _
            IntPtr, ByVal hHash As IntPtr, ByVal Final As _
            Boolean, ByVal dwFlags As Integer, ByVal pbData _
            As Byte(), ByRef pdwDataLen As Integer) As Boolean
        End Function

        <DllImport(CryptDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function CryptDestroyHash(ByVal hHash _
            As IntPtr) As Boolean
        End Function

        <DllImport(CryptDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function CryptDestroyKey(ByVal hKey _
            As IntPtr) As Boolean
        End Function

        <DllImport(KernelDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function GetLastError() As Integer
        End Function

        <DllImport(KernelDll, SetLastError:=True, _
            CharSet:=CharSet.Unicode)> _
        Public Shared Function FormatMessage(ByVal dwFlags _
            As Integer, ByVal lpSource As String, ByVal _
            dwMessageId As Integer, ByVal dwLanguageId As _
            Integer, ByVal lpBuffer As StringBuilder, ByVal _
            nSize As Integer, ByVal Arguments As String()) _
            As Integer
        End Function

        ''' <summary>
        ''' Example: CALG_MD5 = &amp;H8000 Or 0 Or 3 = &amp;H8003 and CALG_RC2 = &amp;H6000 Or
        ''' &amp;H600 Or 2 = &amp;H6602.
        ''' </summary>
        Public Shared ReadOnly CALG_MD5 As Integer = _
            ALG_CLASS_HASH Or ALG_TYPE_ANY Or ALG_SID_MD5
        Public Shared ReadOnly CALG_DES As Integer = _
            ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_BLOCK Or ALG_SID_DES
        Public Shared ReadOnly CALG_RC2 As Integer = _
            ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_BLOCK Or ALG_SID_RC2
        Public Shared ReadOnly CALG_RC4 As Integer = _
            ALG_CLASS_DATA_ENCRYPT Or ALG_TYPE_STREAM Or ALG_SID_RC4

        Public Const FORMAT_MESSAGE_FROM_SYSTEM As Integer = _
            &H1000

    End Class

    #End Region

    #End Region

End Class
