' Stand-in for the licensed Cryptography component (Cryptography.CryptographyService) that EasySMS
' uses to encrypt and decrypt the saved gateway passwords. Its licence check stays in force: no
' licence key is made and none is accepted, so Encrypt and Decrypt always refuse with a licence
' error. Only the members EasySMS calls.
Imports System.ComponentModel

Namespace Cryptography

    Public Class CryptographyService

        ''' <summary>
        ''' The passphrase the keys would be derived from once the component is licensed.
        ''' </summary>
        Public Sub New(ByVal passphrase As String)
        End Sub

        ''' <summary>
        ''' The licence key the caller sets before each Encrypt or Decrypt.
        ''' </summary>
        Public Property LicenseKey As String

        Public Function Encrypt(ByVal text As String) As String
            Throw LicenceError()
        End Function

        Public Function Decrypt(ByVal text As String) As String
            Throw LicenceError()
        End Function

        ''' <summary>
        ''' The licence check: this copy holds no valid licence key, so every key is refused.
        ''' </summary>
        Private Function LicenceError() As LicenseException
            If String.IsNullOrEmpty(LicenseKey) Then
                Return New LicenseException(GetType(CryptographyService), Me, "Cryptography is not licensed: no licence key is set.")
            End If
            Return New LicenseException(GetType(CryptographyService), Me, "Cryptography is not licensed: the licence key is not valid.")
        End Function

    End Class

End Namespace
